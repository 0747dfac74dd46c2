Partial Friend Class Resources

    Friend Shared ReadOnly Property str31048() As String
        Get
            Return ResourceManager.GetString("str31048", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str31049() As String
        Get
            Return ResourceManager.GetString("str31049", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str31050() As String
        Get
            Return ResourceManager.GetString("str31050", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str31051() As String
        Get
            Return ResourceManager.GetString("str31051", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str31052() As String
        Get
            Return ResourceManager.GetString("str31052", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str32() As String
        Get
            Return ResourceManager.GetString("str32", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str32001() As String
        Get
            Return ResourceManager.GetString("str32001", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str32002() As String
        Get
            Return ResourceManager.GetString("str32002", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str32003() As String
        Get
            Return ResourceManager.GetString("str32003", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str32004() As String
        Get
            Return ResourceManager.GetString("str32004", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str32005() As String
        Get
            Return ResourceManager.GetString("str32005", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str32006() As String
        Get
            Return ResourceManager.GetString("str32006", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str32007() As String
        Get
            Return ResourceManager.GetString("str32007", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str32008() As String
        Get
            Return ResourceManager.GetString("str32008", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str32009() As String
        Get
            Return ResourceManager.GetString("str32009", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str32010() As String
        Get
            Return ResourceManager.GetString("str32010", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str32011() As String
        Get
            Return ResourceManager.GetString("str32011", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str32012() As String
        Get
            Return ResourceManager.GetString("str32012", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str32013() As String
        Get
            Return ResourceManager.GetString("str32013", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str32014() As String
        Get
            Return ResourceManager.GetString("str32014", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str32015() As String
        Get
            Return ResourceManager.GetString("str32015", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str32016() As String
        Get
            Return ResourceManager.GetString("str32016", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str32017() As String
        Get
            Return ResourceManager.GetString("str32017", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str32018() As String
        Get
            Return ResourceManager.GetString("str32018", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str32019() As String
        Get
            Return ResourceManager.GetString("str32019", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str32020() As String
        Get
            Return ResourceManager.GetString("str32020", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str32021() As String
        Get
            Return ResourceManager.GetString("str32021", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str32022() As String
        Get
            Return ResourceManager.GetString("str32022", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str32023() As String
        Get
            Return ResourceManager.GetString("str32023", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str32024() As String
        Get
            Return ResourceManager.GetString("str32024", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str32025() As String
        Get
            Return ResourceManager.GetString("str32025", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str32026() As String
        Get
            Return ResourceManager.GetString("str32026", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str32027() As String
        Get
            Return ResourceManager.GetString("str32027", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str32028() As String
        Get
            Return ResourceManager.GetString("str32028", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str32029() As String
        Get
            Return ResourceManager.GetString("str32029", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str32030() As String
        Get
            Return ResourceManager.GetString("str32030", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str32031() As String
        Get
            Return ResourceManager.GetString("str32031", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str32032() As String
        Get
            Return ResourceManager.GetString("str32032", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str32033() As String
        Get
            Return ResourceManager.GetString("str32033", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str32034() As String
        Get
            Return ResourceManager.GetString("str32034", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str32035() As String
        Get
            Return ResourceManager.GetString("str32035", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str32036() As String
        Get
            Return ResourceManager.GetString("str32036", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str32037() As String
        Get
            Return ResourceManager.GetString("str32037", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str32038() As String
        Get
            Return ResourceManager.GetString("str32038", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str32039() As String
        Get
            Return ResourceManager.GetString("str32039", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str32040() As String
        Get
            Return ResourceManager.GetString("str32040", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str32041() As String
        Get
            Return ResourceManager.GetString("str32041", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str32042() As String
        Get
            Return ResourceManager.GetString("str32042", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str32043() As String
        Get
            Return ResourceManager.GetString("str32043", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str32044() As String
        Get
            Return ResourceManager.GetString("str32044", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str32045() As String
        Get
            Return ResourceManager.GetString("str32045", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str32046() As String
        Get
            Return ResourceManager.GetString("str32046", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str32047() As String
        Get
            Return ResourceManager.GetString("str32047", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str32048() As String
        Get
            Return ResourceManager.GetString("str32048", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str32049() As String
        Get
            Return ResourceManager.GetString("str32049", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str32050() As String
        Get
            Return ResourceManager.GetString("str32050", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str32051() As String
        Get
            Return ResourceManager.GetString("str32051", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str32052() As String
        Get
            Return ResourceManager.GetString("str32052", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str32053() As String
        Get
            Return ResourceManager.GetString("str32053", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str32054() As String
        Get
            Return ResourceManager.GetString("str32054", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str32055() As String
        Get
            Return ResourceManager.GetString("str32055", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str32056() As String
        Get
            Return ResourceManager.GetString("str32056", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str32057() As String
        Get
            Return ResourceManager.GetString("str32057", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str32058() As String
        Get
            Return ResourceManager.GetString("str32058", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str32059() As String
        Get
            Return ResourceManager.GetString("str32059", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str32060() As String
        Get
            Return ResourceManager.GetString("str32060", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str32061() As String
        Get
            Return ResourceManager.GetString("str32061", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str32062() As String
        Get
            Return ResourceManager.GetString("str32062", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str32063() As String
        Get
            Return ResourceManager.GetString("str32063", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str32064() As String
        Get
            Return ResourceManager.GetString("str32064", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str32065() As String
        Get
            Return ResourceManager.GetString("str32065", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str32066() As String
        Get
            Return ResourceManager.GetString("str32066", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str32067() As String
        Get
            Return ResourceManager.GetString("str32067", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str32068() As String
        Get
            Return ResourceManager.GetString("str32068", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str32069() As String
        Get
            Return ResourceManager.GetString("str32069", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str32070() As String
        Get
            Return ResourceManager.GetString("str32070", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str32071() As String
        Get
            Return ResourceManager.GetString("str32071", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str32072() As String
        Get
            Return ResourceManager.GetString("str32072", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str32073() As String
        Get
            Return ResourceManager.GetString("str32073", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str32074() As String
        Get
            Return ResourceManager.GetString("str32074", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str32075() As String
        Get
            Return ResourceManager.GetString("str32075", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str32076() As String
        Get
            Return ResourceManager.GetString("str32076", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str32077() As String
        Get
            Return ResourceManager.GetString("str32077", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str32078() As String
        Get
            Return ResourceManager.GetString("str32078", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str32079() As String
        Get
            Return ResourceManager.GetString("str32079", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str32080() As String
        Get
            Return ResourceManager.GetString("str32080", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str32081() As String
        Get
            Return ResourceManager.GetString("str32081", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str32082() As String
        Get
            Return ResourceManager.GetString("str32082", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str32083() As String
        Get
            Return ResourceManager.GetString("str32083", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str32084() As String
        Get
            Return ResourceManager.GetString("str32084", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str32085() As String
        Get
            Return ResourceManager.GetString("str32085", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str32086() As String
        Get
            Return ResourceManager.GetString("str32086", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str32087() As String
        Get
            Return ResourceManager.GetString("str32087", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str32088() As String
        Get
            Return ResourceManager.GetString("str32088", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str32089() As String
        Get
            Return ResourceManager.GetString("str32089", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str32090() As String
        Get
            Return ResourceManager.GetString("str32090", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str32091() As String
        Get
            Return ResourceManager.GetString("str32091", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str32092() As String
        Get
            Return ResourceManager.GetString("str32092", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str32093() As String
        Get
            Return ResourceManager.GetString("str32093", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str32094() As String
        Get
            Return ResourceManager.GetString("str32094", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str32095() As String
        Get
            Return ResourceManager.GetString("str32095", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str32096() As String
        Get
            Return ResourceManager.GetString("str32096", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str32097() As String
        Get
            Return ResourceManager.GetString("str32097", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str32098() As String
        Get
            Return ResourceManager.GetString("str32098", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str32099() As String
        Get
            Return ResourceManager.GetString("str32099", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str32100() As String
        Get
            Return ResourceManager.GetString("str32100", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str32101() As String
        Get
            Return ResourceManager.GetString("str32101", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str32102() As String
        Get
            Return ResourceManager.GetString("str32102", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str32103() As String
        Get
            Return ResourceManager.GetString("str32103", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str32201() As String
        Get
            Return ResourceManager.GetString("str32201", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str32202() As String
        Get
            Return ResourceManager.GetString("str32202", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str32203() As String
        Get
            Return ResourceManager.GetString("str32203", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str32204() As String
        Get
            Return ResourceManager.GetString("str32204", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str32205() As String
        Get
            Return ResourceManager.GetString("str32205", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str32206() As String
        Get
            Return ResourceManager.GetString("str32206", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str32207() As String
        Get
            Return ResourceManager.GetString("str32207", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str32208() As String
        Get
            Return ResourceManager.GetString("str32208", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str32254() As String
        Get
            Return ResourceManager.GetString("str32254", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str33() As String
        Get
            Return ResourceManager.GetString("str33", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str33001() As String
        Get
            Return ResourceManager.GetString("str33001", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str33002() As String
        Get
            Return ResourceManager.GetString("str33002", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str33003() As String
        Get
            Return ResourceManager.GetString("str33003", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str33004() As String
        Get
            Return ResourceManager.GetString("str33004", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str34() As String
        Get
            Return ResourceManager.GetString("str34", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str34001() As String
        Get
            Return ResourceManager.GetString("str34001", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str34002() As String
        Get
            Return ResourceManager.GetString("str34002", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str34003() As String
        Get
            Return ResourceManager.GetString("str34003", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str34004() As String
        Get
            Return ResourceManager.GetString("str34004", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str34005() As String
        Get
            Return ResourceManager.GetString("str34005", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str34006() As String
        Get
            Return ResourceManager.GetString("str34006", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str34007() As String
        Get
            Return ResourceManager.GetString("str34007", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str34008() As String
        Get
            Return ResourceManager.GetString("str34008", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str34009() As String
        Get
            Return ResourceManager.GetString("str34009", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str34010() As String
        Get
            Return ResourceManager.GetString("str34010", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str34011() As String
        Get
            Return ResourceManager.GetString("str34011", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str34012() As String
        Get
            Return ResourceManager.GetString("str34012", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str34013() As String
        Get
            Return ResourceManager.GetString("str34013", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str34014() As String
        Get
            Return ResourceManager.GetString("str34014", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str34015() As String
        Get
            Return ResourceManager.GetString("str34015", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str34016() As String
        Get
            Return ResourceManager.GetString("str34016", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str34017() As String
        Get
            Return ResourceManager.GetString("str34017", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str34018() As String
        Get
            Return ResourceManager.GetString("str34018", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str34019() As String
        Get
            Return ResourceManager.GetString("str34019", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str34020() As String
        Get
            Return ResourceManager.GetString("str34020", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str34021() As String
        Get
            Return ResourceManager.GetString("str34021", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str34022() As String
        Get
            Return ResourceManager.GetString("str34022", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str34023() As String
        Get
            Return ResourceManager.GetString("str34023", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str34027() As String
        Get
            Return ResourceManager.GetString("str34027", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str34028() As String
        Get
            Return ResourceManager.GetString("str34028", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str34029() As String
        Get
            Return ResourceManager.GetString("str34029", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str34030() As String
        Get
            Return ResourceManager.GetString("str34030", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str34031() As String
        Get
            Return ResourceManager.GetString("str34031", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str34032() As String
        Get
            Return ResourceManager.GetString("str34032", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str34033() As String
        Get
            Return ResourceManager.GetString("str34033", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str34034() As String
        Get
            Return ResourceManager.GetString("str34034", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str34035() As String
        Get
            Return ResourceManager.GetString("str34035", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str34036() As String
        Get
            Return ResourceManager.GetString("str34036", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str34037() As String
        Get
            Return ResourceManager.GetString("str34037", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str34038() As String
        Get
            Return ResourceManager.GetString("str34038", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str34039() As String
        Get
            Return ResourceManager.GetString("str34039", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str34040() As String
        Get
            Return ResourceManager.GetString("str34040", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str34041() As String
        Get
            Return ResourceManager.GetString("str34041", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str34042() As String
        Get
            Return ResourceManager.GetString("str34042", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str34043() As String
        Get
            Return ResourceManager.GetString("str34043", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str34044() As String
        Get
            Return ResourceManager.GetString("str34044", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str34045() As String
        Get
            Return ResourceManager.GetString("str34045", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str34046() As String
        Get
            Return ResourceManager.GetString("str34046", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str34047() As String
        Get
            Return ResourceManager.GetString("str34047", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str34048() As String
        Get
            Return ResourceManager.GetString("str34048", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str34049() As String
        Get
            Return ResourceManager.GetString("str34049", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str34050() As String
        Get
            Return ResourceManager.GetString("str34050", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str34051() As String
        Get
            Return ResourceManager.GetString("str34051", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str34052() As String
        Get
            Return ResourceManager.GetString("str34052", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str34053() As String
        Get
            Return ResourceManager.GetString("str34053", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str34054() As String
        Get
            Return ResourceManager.GetString("str34054", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str34055() As String
        Get
            Return ResourceManager.GetString("str34055", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str34056() As String
        Get
            Return ResourceManager.GetString("str34056", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str34057() As String
        Get
            Return ResourceManager.GetString("str34057", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str34058() As String
        Get
            Return ResourceManager.GetString("str34058", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str34059() As String
        Get
            Return ResourceManager.GetString("str34059", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str34060() As String
        Get
            Return ResourceManager.GetString("str34060", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str35() As String
        Get
            Return ResourceManager.GetString("str35", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str35001() As String
        Get
            Return ResourceManager.GetString("str35001", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str35002() As String
        Get
            Return ResourceManager.GetString("str35002", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str35003() As String
        Get
            Return ResourceManager.GetString("str35003", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str35004() As String
        Get
            Return ResourceManager.GetString("str35004", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str35005() As String
        Get
            Return ResourceManager.GetString("str35005", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str35006() As String
        Get
            Return ResourceManager.GetString("str35006", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str35007() As String
        Get
            Return ResourceManager.GetString("str35007", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str35008() As String
        Get
            Return ResourceManager.GetString("str35008", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str35009() As String
        Get
            Return ResourceManager.GetString("str35009", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str35010() As String
        Get
            Return ResourceManager.GetString("str35010", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str35011() As String
        Get
            Return ResourceManager.GetString("str35011", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str35012() As String
        Get
            Return ResourceManager.GetString("str35012", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str35013() As String
        Get
            Return ResourceManager.GetString("str35013", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str35014() As String
        Get
            Return ResourceManager.GetString("str35014", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str35015() As String
        Get
            Return ResourceManager.GetString("str35015", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str35016() As String
        Get
            Return ResourceManager.GetString("str35016", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str35017() As String
        Get
            Return ResourceManager.GetString("str35017", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str35018() As String
        Get
            Return ResourceManager.GetString("str35018", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str35019() As String
        Get
            Return ResourceManager.GetString("str35019", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str35020() As String
        Get
            Return ResourceManager.GetString("str35020", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str35021() As String
        Get
            Return ResourceManager.GetString("str35021", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str35022() As String
        Get
            Return ResourceManager.GetString("str35022", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str35023() As String
        Get
            Return ResourceManager.GetString("str35023", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str35024() As String
        Get
            Return ResourceManager.GetString("str35024", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str35025() As String
        Get
            Return ResourceManager.GetString("str35025", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str35026() As String
        Get
            Return ResourceManager.GetString("str35026", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str35027() As String
        Get
            Return ResourceManager.GetString("str35027", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str35028() As String
        Get
            Return ResourceManager.GetString("str35028", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str35029() As String
        Get
            Return ResourceManager.GetString("str35029", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str35030() As String
        Get
            Return ResourceManager.GetString("str35030", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str35031() As String
        Get
            Return ResourceManager.GetString("str35031", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str35032() As String
        Get
            Return ResourceManager.GetString("str35032", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str35033() As String
        Get
            Return ResourceManager.GetString("str35033", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str35034() As String
        Get
            Return ResourceManager.GetString("str35034", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str35035() As String
        Get
            Return ResourceManager.GetString("str35035", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str35036() As String
        Get
            Return ResourceManager.GetString("str35036", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str35037() As String
        Get
            Return ResourceManager.GetString("str35037", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str35038() As String
        Get
            Return ResourceManager.GetString("str35038", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str35039() As String
        Get
            Return ResourceManager.GetString("str35039", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str35040() As String
        Get
            Return ResourceManager.GetString("str35040", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str35041() As String
        Get
            Return ResourceManager.GetString("str35041", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str35042() As String
        Get
            Return ResourceManager.GetString("str35042", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str35043() As String
        Get
            Return ResourceManager.GetString("str35043", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str35044() As String
        Get
            Return ResourceManager.GetString("str35044", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str35045() As String
        Get
            Return ResourceManager.GetString("str35045", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str35046() As String
        Get
            Return ResourceManager.GetString("str35046", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str35047() As String
        Get
            Return ResourceManager.GetString("str35047", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str35048() As String
        Get
            Return ResourceManager.GetString("str35048", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str35049() As String
        Get
            Return ResourceManager.GetString("str35049", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str35050() As String
        Get
            Return ResourceManager.GetString("str35050", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str35051() As String
        Get
            Return ResourceManager.GetString("str35051", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str35052() As String
        Get
            Return ResourceManager.GetString("str35052", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str36() As String
        Get
            Return ResourceManager.GetString("str36", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str37() As String
        Get
            Return ResourceManager.GetString("str37", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str38() As String
        Get
            Return ResourceManager.GetString("str38", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str39() As String
        Get
            Return ResourceManager.GetString("str39", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str4() As String
        Get
            Return ResourceManager.GetString("str4", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str40() As String
        Get
            Return ResourceManager.GetString("str40", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str40001() As String
        Get
            Return ResourceManager.GetString("str40001", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str40002() As String
        Get
            Return ResourceManager.GetString("str40002", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str40003() As String
        Get
            Return ResourceManager.GetString("str40003", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str40004() As String
        Get
            Return ResourceManager.GetString("str40004", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str40005() As String
        Get
            Return ResourceManager.GetString("str40005", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str40006() As String
        Get
            Return ResourceManager.GetString("str40006", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str40007() As String
        Get
            Return ResourceManager.GetString("str40007", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str40008() As String
        Get
            Return ResourceManager.GetString("str40008", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str40009() As String
        Get
            Return ResourceManager.GetString("str40009", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str4001() As String
        Get
            Return ResourceManager.GetString("str4001", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str40010() As String
        Get
            Return ResourceManager.GetString("str40010", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str40011() As String
        Get
            Return ResourceManager.GetString("str40011", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str40012() As String
        Get
            Return ResourceManager.GetString("str40012", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str40013() As String
        Get
            Return ResourceManager.GetString("str40013", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str40014() As String
        Get
            Return ResourceManager.GetString("str40014", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str40015() As String
        Get
            Return ResourceManager.GetString("str40015", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str40016() As String
        Get
            Return ResourceManager.GetString("str40016", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str40017() As String
        Get
            Return ResourceManager.GetString("str40017", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str40018() As String
        Get
            Return ResourceManager.GetString("str40018", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str40019() As String
        Get
            Return ResourceManager.GetString("str40019", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str4002() As String
        Get
            Return ResourceManager.GetString("str4002", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str40020() As String
        Get
            Return ResourceManager.GetString("str40020", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str40021() As String
        Get
            Return ResourceManager.GetString("str40021", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str40022() As String
        Get
            Return ResourceManager.GetString("str40022", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str40023() As String
        Get
            Return ResourceManager.GetString("str40023", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str40024() As String
        Get
            Return ResourceManager.GetString("str40024", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str40025() As String
        Get
            Return ResourceManager.GetString("str40025", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str40026() As String
        Get
            Return ResourceManager.GetString("str40026", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str40027() As String
        Get
            Return ResourceManager.GetString("str40027", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str40028() As String
        Get
            Return ResourceManager.GetString("str40028", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str40029() As String
        Get
            Return ResourceManager.GetString("str40029", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str4003() As String
        Get
            Return ResourceManager.GetString("str4003", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str40030() As String
        Get
            Return ResourceManager.GetString("str40030", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str40031() As String
        Get
            Return ResourceManager.GetString("str40031", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str40032() As String
        Get
            Return ResourceManager.GetString("str40032", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str40033() As String
        Get
            Return ResourceManager.GetString("str40033", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str40034() As String
        Get
            Return ResourceManager.GetString("str40034", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str40035() As String
        Get
            Return ResourceManager.GetString("str40035", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str40036() As String
        Get
            Return ResourceManager.GetString("str40036", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str40037() As String
        Get
            Return ResourceManager.GetString("str40037", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str40038() As String
        Get
            Return ResourceManager.GetString("str40038", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str40039() As String
        Get
            Return ResourceManager.GetString("str40039", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str4004() As String
        Get
            Return ResourceManager.GetString("str4004", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str40040() As String
        Get
            Return ResourceManager.GetString("str40040", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str40041() As String
        Get
            Return ResourceManager.GetString("str40041", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str40042() As String
        Get
            Return ResourceManager.GetString("str40042", resourceCulture)
        End Get
    End Property
End Class
