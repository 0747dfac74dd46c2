Partial Friend Class Resources

    Friend Shared ReadOnly Property str40043() As String
        Get
            Return ResourceManager.GetString("str40043", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str40044() As String
        Get
            Return ResourceManager.GetString("str40044", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str40045() As String
        Get
            Return ResourceManager.GetString("str40045", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str40046() As String
        Get
            Return ResourceManager.GetString("str40046", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str40047() As String
        Get
            Return ResourceManager.GetString("str40047", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str40048() As String
        Get
            Return ResourceManager.GetString("str40048", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str40049() As String
        Get
            Return ResourceManager.GetString("str40049", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str4005() As String
        Get
            Return ResourceManager.GetString("str4005", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str40050() As String
        Get
            Return ResourceManager.GetString("str40050", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str40051() As String
        Get
            Return ResourceManager.GetString("str40051", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str40052() As String
        Get
            Return ResourceManager.GetString("str40052", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str40053() As String
        Get
            Return ResourceManager.GetString("str40053", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str40054() As String
        Get
            Return ResourceManager.GetString("str40054", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str40055() As String
        Get
            Return ResourceManager.GetString("str40055", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str40056() As String
        Get
            Return ResourceManager.GetString("str40056", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str40057() As String
        Get
            Return ResourceManager.GetString("str40057", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str40058() As String
        Get
            Return ResourceManager.GetString("str40058", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str40059() As String
        Get
            Return ResourceManager.GetString("str40059", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str4006() As String
        Get
            Return ResourceManager.GetString("str4006", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str40060() As String
        Get
            Return ResourceManager.GetString("str40060", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str40061() As String
        Get
            Return ResourceManager.GetString("str40061", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str40062() As String
        Get
            Return ResourceManager.GetString("str40062", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str40063() As String
        Get
            Return ResourceManager.GetString("str40063", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str40064() As String
        Get
            Return ResourceManager.GetString("str40064", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str40065() As String
        Get
            Return ResourceManager.GetString("str40065", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str40066() As String
        Get
            Return ResourceManager.GetString("str40066", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str40067() As String
        Get
            Return ResourceManager.GetString("str40067", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str40068() As String
        Get
            Return ResourceManager.GetString("str40068", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str40069() As String
        Get
            Return ResourceManager.GetString("str40069", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str4007() As String
        Get
            Return ResourceManager.GetString("str4007", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str40070() As String
        Get
            Return ResourceManager.GetString("str40070", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str40071() As String
        Get
            Return ResourceManager.GetString("str40071", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str40072() As String
        Get
            Return ResourceManager.GetString("str40072", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str40073() As String
        Get
            Return ResourceManager.GetString("str40073", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str40074() As String
        Get
            Return ResourceManager.GetString("str40074", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str40075() As String
        Get
            Return ResourceManager.GetString("str40075", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str40076() As String
        Get
            Return ResourceManager.GetString("str40076", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str40077() As String
        Get
            Return ResourceManager.GetString("str40077", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str40078() As String
        Get
            Return ResourceManager.GetString("str40078", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str40079() As String
        Get
            Return ResourceManager.GetString("str40079", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str4008() As String
        Get
            Return ResourceManager.GetString("str4008", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str40080() As String
        Get
            Return ResourceManager.GetString("str40080", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str40081() As String
        Get
            Return ResourceManager.GetString("str40081", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str40082() As String
        Get
            Return ResourceManager.GetString("str40082", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str40083() As String
        Get
            Return ResourceManager.GetString("str40083", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str40084() As String
        Get
            Return ResourceManager.GetString("str40084", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str40085() As String
        Get
            Return ResourceManager.GetString("str40085", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str40086() As String
        Get
            Return ResourceManager.GetString("str40086", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str40087() As String
        Get
            Return ResourceManager.GetString("str40087", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str40088() As String
        Get
            Return ResourceManager.GetString("str40088", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str40089() As String
        Get
            Return ResourceManager.GetString("str40089", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str4009() As String
        Get
            Return ResourceManager.GetString("str4009", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str40090() As String
        Get
            Return ResourceManager.GetString("str40090", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str40091() As String
        Get
            Return ResourceManager.GetString("str40091", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str40092() As String
        Get
            Return ResourceManager.GetString("str40092", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str40093() As String
        Get
            Return ResourceManager.GetString("str40093", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str40094() As String
        Get
            Return ResourceManager.GetString("str40094", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str40095() As String
        Get
            Return ResourceManager.GetString("str40095", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str40096() As String
        Get
            Return ResourceManager.GetString("str40096", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str40097() As String
        Get
            Return ResourceManager.GetString("str40097", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str40098() As String
        Get
            Return ResourceManager.GetString("str40098", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str40099() As String
        Get
            Return ResourceManager.GetString("str40099", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str4010() As String
        Get
            Return ResourceManager.GetString("str4010", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str40100() As String
        Get
            Return ResourceManager.GetString("str40100", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str40101() As String
        Get
            Return ResourceManager.GetString("str40101", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str40102() As String
        Get
            Return ResourceManager.GetString("str40102", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str40103() As String
        Get
            Return ResourceManager.GetString("str40103", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str40104() As String
        Get
            Return ResourceManager.GetString("str40104", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str40105() As String
        Get
            Return ResourceManager.GetString("str40105", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str40106() As String
        Get
            Return ResourceManager.GetString("str40106", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str40107() As String
        Get
            Return ResourceManager.GetString("str40107", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str40108() As String
        Get
            Return ResourceManager.GetString("str40108", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str40109() As String
        Get
            Return ResourceManager.GetString("str40109", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str4011() As String
        Get
            Return ResourceManager.GetString("str4011", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str40110() As String
        Get
            Return ResourceManager.GetString("str40110", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str40111() As String
        Get
            Return ResourceManager.GetString("str40111", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str40112() As String
        Get
            Return ResourceManager.GetString("str40112", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str40113() As String
        Get
            Return ResourceManager.GetString("str40113", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str40114() As String
        Get
            Return ResourceManager.GetString("str40114", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str40115() As String
        Get
            Return ResourceManager.GetString("str40115", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str40116() As String
        Get
            Return ResourceManager.GetString("str40116", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str40117() As String
        Get
            Return ResourceManager.GetString("str40117", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str40118() As String
        Get
            Return ResourceManager.GetString("str40118", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str40119() As String
        Get
            Return ResourceManager.GetString("str40119", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str4012() As String
        Get
            Return ResourceManager.GetString("str4012", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str40120() As String
        Get
            Return ResourceManager.GetString("str40120", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str40121() As String
        Get
            Return ResourceManager.GetString("str40121", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str40122() As String
        Get
            Return ResourceManager.GetString("str40122", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str40123() As String
        Get
            Return ResourceManager.GetString("str40123", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str40124() As String
        Get
            Return ResourceManager.GetString("str40124", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str40125() As String
        Get
            Return ResourceManager.GetString("str40125", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str40126() As String
        Get
            Return ResourceManager.GetString("str40126", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str40127() As String
        Get
            Return ResourceManager.GetString("str40127", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str40128() As String
        Get
            Return ResourceManager.GetString("str40128", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str40129() As String
        Get
            Return ResourceManager.GetString("str40129", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str4013() As String
        Get
            Return ResourceManager.GetString("str4013", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str40130() As String
        Get
            Return ResourceManager.GetString("str40130", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str40131() As String
        Get
            Return ResourceManager.GetString("str40131", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str40132() As String
        Get
            Return ResourceManager.GetString("str40132", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str40133() As String
        Get
            Return ResourceManager.GetString("str40133", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str40134() As String
        Get
            Return ResourceManager.GetString("str40134", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str40135() As String
        Get
            Return ResourceManager.GetString("str40135", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str40136() As String
        Get
            Return ResourceManager.GetString("str40136", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str40137() As String
        Get
            Return ResourceManager.GetString("str40137", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str40138() As String
        Get
            Return ResourceManager.GetString("str40138", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str40139() As String
        Get
            Return ResourceManager.GetString("str40139", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str4014() As String
        Get
            Return ResourceManager.GetString("str4014", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str40140() As String
        Get
            Return ResourceManager.GetString("str40140", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str40141() As String
        Get
            Return ResourceManager.GetString("str40141", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str40142() As String
        Get
            Return ResourceManager.GetString("str40142", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str40143() As String
        Get
            Return ResourceManager.GetString("str40143", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str40144() As String
        Get
            Return ResourceManager.GetString("str40144", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str40145() As String
        Get
            Return ResourceManager.GetString("str40145", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str40146() As String
        Get
            Return ResourceManager.GetString("str40146", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str40147() As String
        Get
            Return ResourceManager.GetString("str40147", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str40148() As String
        Get
            Return ResourceManager.GetString("str40148", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str40149() As String
        Get
            Return ResourceManager.GetString("str40149", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str4015() As String
        Get
            Return ResourceManager.GetString("str4015", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str40150() As String
        Get
            Return ResourceManager.GetString("str40150", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str40151() As String
        Get
            Return ResourceManager.GetString("str40151", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str40152() As String
        Get
            Return ResourceManager.GetString("str40152", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str40153() As String
        Get
            Return ResourceManager.GetString("str40153", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str40154() As String
        Get
            Return ResourceManager.GetString("str40154", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str40155() As String
        Get
            Return ResourceManager.GetString("str40155", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str40156() As String
        Get
            Return ResourceManager.GetString("str40156", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str40157() As String
        Get
            Return ResourceManager.GetString("str40157", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str40158() As String
        Get
            Return ResourceManager.GetString("str40158", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str40159() As String
        Get
            Return ResourceManager.GetString("str40159", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str4016() As String
        Get
            Return ResourceManager.GetString("str4016", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str40160() As String
        Get
            Return ResourceManager.GetString("str40160", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str40161() As String
        Get
            Return ResourceManager.GetString("str40161", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str40162() As String
        Get
            Return ResourceManager.GetString("str40162", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str40163() As String
        Get
            Return ResourceManager.GetString("str40163", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str40164() As String
        Get
            Return ResourceManager.GetString("str40164", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str40165() As String
        Get
            Return ResourceManager.GetString("str40165", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str40166() As String
        Get
            Return ResourceManager.GetString("str40166", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str40167() As String
        Get
            Return ResourceManager.GetString("str40167", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str40168() As String
        Get
            Return ResourceManager.GetString("str40168", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str40169() As String
        Get
            Return ResourceManager.GetString("str40169", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str4017() As String
        Get
            Return ResourceManager.GetString("str4017", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str40170() As String
        Get
            Return ResourceManager.GetString("str40170", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str40171() As String
        Get
            Return ResourceManager.GetString("str40171", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str40172() As String
        Get
            Return ResourceManager.GetString("str40172", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str40173() As String
        Get
            Return ResourceManager.GetString("str40173", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str40174() As String
        Get
            Return ResourceManager.GetString("str40174", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str40175() As String
        Get
            Return ResourceManager.GetString("str40175", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str40176() As String
        Get
            Return ResourceManager.GetString("str40176", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str40177() As String
        Get
            Return ResourceManager.GetString("str40177", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str40178() As String
        Get
            Return ResourceManager.GetString("str40178", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str40179() As String
        Get
            Return ResourceManager.GetString("str40179", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str4018() As String
        Get
            Return ResourceManager.GetString("str4018", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str40180() As String
        Get
            Return ResourceManager.GetString("str40180", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str40181() As String
        Get
            Return ResourceManager.GetString("str40181", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str40182() As String
        Get
            Return ResourceManager.GetString("str40182", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str40183() As String
        Get
            Return ResourceManager.GetString("str40183", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str40184() As String
        Get
            Return ResourceManager.GetString("str40184", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str40185() As String
        Get
            Return ResourceManager.GetString("str40185", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str40186() As String
        Get
            Return ResourceManager.GetString("str40186", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str40187() As String
        Get
            Return ResourceManager.GetString("str40187", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str40188() As String
        Get
            Return ResourceManager.GetString("str40188", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str40189() As String
        Get
            Return ResourceManager.GetString("str40189", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str4019() As String
        Get
            Return ResourceManager.GetString("str4019", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str40190() As String
        Get
            Return ResourceManager.GetString("str40190", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str40191() As String
        Get
            Return ResourceManager.GetString("str40191", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str40192() As String
        Get
            Return ResourceManager.GetString("str40192", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str40193() As String
        Get
            Return ResourceManager.GetString("str40193", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str40194() As String
        Get
            Return ResourceManager.GetString("str40194", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str40195() As String
        Get
            Return ResourceManager.GetString("str40195", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str40196() As String
        Get
            Return ResourceManager.GetString("str40196", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str40197() As String
        Get
            Return ResourceManager.GetString("str40197", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str40198() As String
        Get
            Return ResourceManager.GetString("str40198", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str40199() As String
        Get
            Return ResourceManager.GetString("str40199", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str4020() As String
        Get
            Return ResourceManager.GetString("str4020", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str40200() As String
        Get
            Return ResourceManager.GetString("str40200", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str40201() As String
        Get
            Return ResourceManager.GetString("str40201", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str40202() As String
        Get
            Return ResourceManager.GetString("str40202", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str40203() As String
        Get
            Return ResourceManager.GetString("str40203", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str40204() As String
        Get
            Return ResourceManager.GetString("str40204", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str40205() As String
        Get
            Return ResourceManager.GetString("str40205", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str40206() As String
        Get
            Return ResourceManager.GetString("str40206", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str40207() As String
        Get
            Return ResourceManager.GetString("str40207", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str40208() As String
        Get
            Return ResourceManager.GetString("str40208", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str40209() As String
        Get
            Return ResourceManager.GetString("str40209", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str4021() As String
        Get
            Return ResourceManager.GetString("str4021", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str40210() As String
        Get
            Return ResourceManager.GetString("str40210", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str40211() As String
        Get
            Return ResourceManager.GetString("str40211", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str40212() As String
        Get
            Return ResourceManager.GetString("str40212", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str40213() As String
        Get
            Return ResourceManager.GetString("str40213", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str40214() As String
        Get
            Return ResourceManager.GetString("str40214", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str40215() As String
        Get
            Return ResourceManager.GetString("str40215", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str40216() As String
        Get
            Return ResourceManager.GetString("str40216", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str40217() As String
        Get
            Return ResourceManager.GetString("str40217", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str40218() As String
        Get
            Return ResourceManager.GetString("str40218", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str40219() As String
        Get
            Return ResourceManager.GetString("str40219", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str4022() As String
        Get
            Return ResourceManager.GetString("str4022", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str40220() As String
        Get
            Return ResourceManager.GetString("str40220", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str40221() As String
        Get
            Return ResourceManager.GetString("str40221", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str40222() As String
        Get
            Return ResourceManager.GetString("str40222", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str40223() As String
        Get
            Return ResourceManager.GetString("str40223", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str40224() As String
        Get
            Return ResourceManager.GetString("str40224", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str40225() As String
        Get
            Return ResourceManager.GetString("str40225", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str40226() As String
        Get
            Return ResourceManager.GetString("str40226", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str40227() As String
        Get
            Return ResourceManager.GetString("str40227", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str40228() As String
        Get
            Return ResourceManager.GetString("str40228", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str40229() As String
        Get
            Return ResourceManager.GetString("str40229", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str4023() As String
        Get
            Return ResourceManager.GetString("str4023", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str40230() As String
        Get
            Return ResourceManager.GetString("str40230", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str40231() As String
        Get
            Return ResourceManager.GetString("str40231", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str40232() As String
        Get
            Return ResourceManager.GetString("str40232", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str40233() As String
        Get
            Return ResourceManager.GetString("str40233", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str40234() As String
        Get
            Return ResourceManager.GetString("str40234", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str40235() As String
        Get
            Return ResourceManager.GetString("str40235", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str40236() As String
        Get
            Return ResourceManager.GetString("str40236", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str40237() As String
        Get
            Return ResourceManager.GetString("str40237", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str40238() As String
        Get
            Return ResourceManager.GetString("str40238", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str40239() As String
        Get
            Return ResourceManager.GetString("str40239", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str40240() As String
        Get
            Return ResourceManager.GetString("str40240", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str40241() As String
        Get
            Return ResourceManager.GetString("str40241", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str40242() As String
        Get
            Return ResourceManager.GetString("str40242", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str40243() As String
        Get
            Return ResourceManager.GetString("str40243", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str40244() As String
        Get
            Return ResourceManager.GetString("str40244", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str40245() As String
        Get
            Return ResourceManager.GetString("str40245", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str40246() As String
        Get
            Return ResourceManager.GetString("str40246", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str40247() As String
        Get
            Return ResourceManager.GetString("str40247", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str40248() As String
        Get
            Return ResourceManager.GetString("str40248", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str40249() As String
        Get
            Return ResourceManager.GetString("str40249", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str40250() As String
        Get
            Return ResourceManager.GetString("str40250", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str40251() As String
        Get
            Return ResourceManager.GetString("str40251", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str40252() As String
        Get
            Return ResourceManager.GetString("str40252", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str40253() As String
        Get
            Return ResourceManager.GetString("str40253", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str4027() As String
        Get
            Return ResourceManager.GetString("str4027", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str4028() As String
        Get
            Return ResourceManager.GetString("str4028", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str4029() As String
        Get
            Return ResourceManager.GetString("str4029", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str4030() As String
        Get
            Return ResourceManager.GetString("str4030", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str4031() As String
        Get
            Return ResourceManager.GetString("str4031", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str4032() As String
        Get
            Return ResourceManager.GetString("str4032", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str4033() As String
        Get
            Return ResourceManager.GetString("str4033", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str4034() As String
        Get
            Return ResourceManager.GetString("str4034", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str4035() As String
        Get
            Return ResourceManager.GetString("str4035", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str4036() As String
        Get
            Return ResourceManager.GetString("str4036", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str4037() As String
        Get
            Return ResourceManager.GetString("str4037", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str4038() As String
        Get
            Return ResourceManager.GetString("str4038", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str4039() As String
        Get
            Return ResourceManager.GetString("str4039", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str4040() As String
        Get
            Return ResourceManager.GetString("str4040", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str4041() As String
        Get
            Return ResourceManager.GetString("str4041", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str4042() As String
        Get
            Return ResourceManager.GetString("str4042", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str4043() As String
        Get
            Return ResourceManager.GetString("str4043", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str4044() As String
        Get
            Return ResourceManager.GetString("str4044", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str4045() As String
        Get
            Return ResourceManager.GetString("str4045", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str4046() As String
        Get
            Return ResourceManager.GetString("str4046", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str4047() As String
        Get
            Return ResourceManager.GetString("str4047", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str4048() As String
        Get
            Return ResourceManager.GetString("str4048", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str4049() As String
        Get
            Return ResourceManager.GetString("str4049", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str4050() As String
        Get
            Return ResourceManager.GetString("str4050", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str4051() As String
        Get
            Return ResourceManager.GetString("str4051", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str4052() As String
        Get
            Return ResourceManager.GetString("str4052", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str4053() As String
        Get
            Return ResourceManager.GetString("str4053", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str4054() As String
        Get
            Return ResourceManager.GetString("str4054", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str4055() As String
        Get
            Return ResourceManager.GetString("str4055", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str4056() As String
        Get
            Return ResourceManager.GetString("str4056", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str4057() As String
        Get
            Return ResourceManager.GetString("str4057", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str4058() As String
        Get
            Return ResourceManager.GetString("str4058", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str4059() As String
        Get
            Return ResourceManager.GetString("str4059", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str4060() As String
        Get
            Return ResourceManager.GetString("str4060", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str41() As String
        Get
            Return ResourceManager.GetString("str41", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str41001() As String
        Get
            Return ResourceManager.GetString("str41001", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str41002() As String
        Get
            Return ResourceManager.GetString("str41002", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str41003() As String
        Get
            Return ResourceManager.GetString("str41003", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str41004() As String
        Get
            Return ResourceManager.GetString("str41004", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str41005() As String
        Get
            Return ResourceManager.GetString("str41005", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str41006() As String
        Get
            Return ResourceManager.GetString("str41006", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str41007() As String
        Get
            Return ResourceManager.GetString("str41007", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str41008() As String
        Get
            Return ResourceManager.GetString("str41008", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str41009() As String
        Get
            Return ResourceManager.GetString("str41009", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str41010() As String
        Get
            Return ResourceManager.GetString("str41010", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str41011() As String
        Get
            Return ResourceManager.GetString("str41011", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str41012() As String
        Get
            Return ResourceManager.GetString("str41012", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str41013() As String
        Get
            Return ResourceManager.GetString("str41013", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str41014() As String
        Get
            Return ResourceManager.GetString("str41014", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str41015() As String
        Get
            Return ResourceManager.GetString("str41015", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str41016() As String
        Get
            Return ResourceManager.GetString("str41016", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str41017() As String
        Get
            Return ResourceManager.GetString("str41017", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str41018() As String
        Get
            Return ResourceManager.GetString("str41018", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str41019() As String
        Get
            Return ResourceManager.GetString("str41019", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str41020() As String
        Get
            Return ResourceManager.GetString("str41020", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str41021() As String
        Get
            Return ResourceManager.GetString("str41021", resourceCulture)
        End Get
    End Property
End Class
