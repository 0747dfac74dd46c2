'''<summary>
'''  A strongly-typed resource class, for looking up localized strings, etc.
'''</summary>
Partial Friend Class Resources

    Friend Shared ReadOnly Property str22008() As String
        Get
            Return ResourceManager.GetString("str22008", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str22009() As String
        Get
            Return ResourceManager.GetString("str22009", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str2201() As String
        Get
            Return ResourceManager.GetString("str2201", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str22010() As String
        Get
            Return ResourceManager.GetString("str22010", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str22011() As String
        Get
            Return ResourceManager.GetString("str22011", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str22012() As String
        Get
            Return ResourceManager.GetString("str22012", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str22013() As String
        Get
            Return ResourceManager.GetString("str22013", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str22014() As String
        Get
            Return ResourceManager.GetString("str22014", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str22015() As String
        Get
            Return ResourceManager.GetString("str22015", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str22016() As String
        Get
            Return ResourceManager.GetString("str22016", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str22017() As String
        Get
            Return ResourceManager.GetString("str22017", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str22018() As String
        Get
            Return ResourceManager.GetString("str22018", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str22019() As String
        Get
            Return ResourceManager.GetString("str22019", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str2202() As String
        Get
            Return ResourceManager.GetString("str2202", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str22020() As String
        Get
            Return ResourceManager.GetString("str22020", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str22021() As String
        Get
            Return ResourceManager.GetString("str22021", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str22022() As String
        Get
            Return ResourceManager.GetString("str22022", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str22023() As String
        Get
            Return ResourceManager.GetString("str22023", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str22024() As String
        Get
            Return ResourceManager.GetString("str22024", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str22025() As String
        Get
            Return ResourceManager.GetString("str22025", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str22026() As String
        Get
            Return ResourceManager.GetString("str22026", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str22027() As String
        Get
            Return ResourceManager.GetString("str22027", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str22028() As String
        Get
            Return ResourceManager.GetString("str22028", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str22029() As String
        Get
            Return ResourceManager.GetString("str22029", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str2203() As String
        Get
            Return ResourceManager.GetString("str2203", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str22030() As String
        Get
            Return ResourceManager.GetString("str22030", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str22031() As String
        Get
            Return ResourceManager.GetString("str22031", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str22032() As String
        Get
            Return ResourceManager.GetString("str22032", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str22033() As String
        Get
            Return ResourceManager.GetString("str22033", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str22034() As String
        Get
            Return ResourceManager.GetString("str22034", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str22035() As String
        Get
            Return ResourceManager.GetString("str22035", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str22036() As String
        Get
            Return ResourceManager.GetString("str22036", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str22037() As String
        Get
            Return ResourceManager.GetString("str22037", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str22038() As String
        Get
            Return ResourceManager.GetString("str22038", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str22039() As String
        Get
            Return ResourceManager.GetString("str22039", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str2204() As String
        Get
            Return ResourceManager.GetString("str2204", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str22040() As String
        Get
            Return ResourceManager.GetString("str22040", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str22041() As String
        Get
            Return ResourceManager.GetString("str22041", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str22042() As String
        Get
            Return ResourceManager.GetString("str22042", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str22043() As String
        Get
            Return ResourceManager.GetString("str22043", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str22044() As String
        Get
            Return ResourceManager.GetString("str22044", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str22045() As String
        Get
            Return ResourceManager.GetString("str22045", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str22046() As String
        Get
            Return ResourceManager.GetString("str22046", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str22047() As String
        Get
            Return ResourceManager.GetString("str22047", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str22048() As String
        Get
            Return ResourceManager.GetString("str22048", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str22049() As String
        Get
            Return ResourceManager.GetString("str22049", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str2205() As String
        Get
            Return ResourceManager.GetString("str2205", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str22050() As String
        Get
            Return ResourceManager.GetString("str22050", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str22051() As String
        Get
            Return ResourceManager.GetString("str22051", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str22052() As String
        Get
            Return ResourceManager.GetString("str22052", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str22053() As String
        Get
            Return ResourceManager.GetString("str22053", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str22054() As String
        Get
            Return ResourceManager.GetString("str22054", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str22055() As String
        Get
            Return ResourceManager.GetString("str22055", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str22056() As String
        Get
            Return ResourceManager.GetString("str22056", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str22057() As String
        Get
            Return ResourceManager.GetString("str22057", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str22058() As String
        Get
            Return ResourceManager.GetString("str22058", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str22059() As String
        Get
            Return ResourceManager.GetString("str22059", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str2206() As String
        Get
            Return ResourceManager.GetString("str2206", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str22060() As String
        Get
            Return ResourceManager.GetString("str22060", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str22061() As String
        Get
            Return ResourceManager.GetString("str22061", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str22062() As String
        Get
            Return ResourceManager.GetString("str22062", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str22063() As String
        Get
            Return ResourceManager.GetString("str22063", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str22064() As String
        Get
            Return ResourceManager.GetString("str22064", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str22065() As String
        Get
            Return ResourceManager.GetString("str22065", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str22066() As String
        Get
            Return ResourceManager.GetString("str22066", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str22067() As String
        Get
            Return ResourceManager.GetString("str22067", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str22068() As String
        Get
            Return ResourceManager.GetString("str22068", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str22069() As String
        Get
            Return ResourceManager.GetString("str22069", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str2207() As String
        Get
            Return ResourceManager.GetString("str2207", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str22070() As String
        Get
            Return ResourceManager.GetString("str22070", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str22071() As String
        Get
            Return ResourceManager.GetString("str22071", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str22072() As String
        Get
            Return ResourceManager.GetString("str22072", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str22073() As String
        Get
            Return ResourceManager.GetString("str22073", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str22074() As String
        Get
            Return ResourceManager.GetString("str22074", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str22075() As String
        Get
            Return ResourceManager.GetString("str22075", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str22076() As String
        Get
            Return ResourceManager.GetString("str22076", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str22077() As String
        Get
            Return ResourceManager.GetString("str22077", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str22078() As String
        Get
            Return ResourceManager.GetString("str22078", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str22079() As String
        Get
            Return ResourceManager.GetString("str22079", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str2208() As String
        Get
            Return ResourceManager.GetString("str2208", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str22080() As String
        Get
            Return ResourceManager.GetString("str22080", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str22081() As String
        Get
            Return ResourceManager.GetString("str22081", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str22082() As String
        Get
            Return ResourceManager.GetString("str22082", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str22083() As String
        Get
            Return ResourceManager.GetString("str22083", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str22084() As String
        Get
            Return ResourceManager.GetString("str22084", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str22085() As String
        Get
            Return ResourceManager.GetString("str22085", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str22086() As String
        Get
            Return ResourceManager.GetString("str22086", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str22087() As String
        Get
            Return ResourceManager.GetString("str22087", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str22088() As String
        Get
            Return ResourceManager.GetString("str22088", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str22089() As String
        Get
            Return ResourceManager.GetString("str22089", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str22090() As String
        Get
            Return ResourceManager.GetString("str22090", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str22091() As String
        Get
            Return ResourceManager.GetString("str22091", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str22092() As String
        Get
            Return ResourceManager.GetString("str22092", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str22093() As String
        Get
            Return ResourceManager.GetString("str22093", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str22094() As String
        Get
            Return ResourceManager.GetString("str22094", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str22095() As String
        Get
            Return ResourceManager.GetString("str22095", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str22096() As String
        Get
            Return ResourceManager.GetString("str22096", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str22097() As String
        Get
            Return ResourceManager.GetString("str22097", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str22098() As String
        Get
            Return ResourceManager.GetString("str22098", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str22099() As String
        Get
            Return ResourceManager.GetString("str22099", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str221() As String
        Get
            Return ResourceManager.GetString("str221", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str22100() As String
        Get
            Return ResourceManager.GetString("str22100", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str22101() As String
        Get
            Return ResourceManager.GetString("str22101", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str22102() As String
        Get
            Return ResourceManager.GetString("str22102", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str22103() As String
        Get
            Return ResourceManager.GetString("str22103", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str222() As String
        Get
            Return ResourceManager.GetString("str222", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str22201() As String
        Get
            Return ResourceManager.GetString("str22201", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str22202() As String
        Get
            Return ResourceManager.GetString("str22202", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str22203() As String
        Get
            Return ResourceManager.GetString("str22203", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str22204() As String
        Get
            Return ResourceManager.GetString("str22204", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str22205() As String
        Get
            Return ResourceManager.GetString("str22205", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str22206() As String
        Get
            Return ResourceManager.GetString("str22206", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str22207() As String
        Get
            Return ResourceManager.GetString("str22207", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str22208() As String
        Get
            Return ResourceManager.GetString("str22208", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str22254() As String
        Get
            Return ResourceManager.GetString("str22254", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str223() As String
        Get
            Return ResourceManager.GetString("str223", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str224() As String
        Get
            Return ResourceManager.GetString("str224", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str225() As String
        Get
            Return ResourceManager.GetString("str225", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str2254() As String
        Get
            Return ResourceManager.GetString("str2254", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str226() As String
        Get
            Return ResourceManager.GetString("str226", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str227() As String
        Get
            Return ResourceManager.GetString("str227", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str228() As String
        Get
            Return ResourceManager.GetString("str228", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str229() As String
        Get
            Return ResourceManager.GetString("str229", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str23() As String
        Get
            Return ResourceManager.GetString("str23", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str230() As String
        Get
            Return ResourceManager.GetString("str230", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str23001() As String
        Get
            Return ResourceManager.GetString("str23001", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str23002() As String
        Get
            Return ResourceManager.GetString("str23002", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str23003() As String
        Get
            Return ResourceManager.GetString("str23003", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str23004() As String
        Get
            Return ResourceManager.GetString("str23004", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str231() As String
        Get
            Return ResourceManager.GetString("str231", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str232() As String
        Get
            Return ResourceManager.GetString("str232", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str233() As String
        Get
            Return ResourceManager.GetString("str233", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str234() As String
        Get
            Return ResourceManager.GetString("str234", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str235() As String
        Get
            Return ResourceManager.GetString("str235", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str236() As String
        Get
            Return ResourceManager.GetString("str236", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str237() As String
        Get
            Return ResourceManager.GetString("str237", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str238() As String
        Get
            Return ResourceManager.GetString("str238", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str239() As String
        Get
            Return ResourceManager.GetString("str239", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str24() As String
        Get
            Return ResourceManager.GetString("str24", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str240() As String
        Get
            Return ResourceManager.GetString("str240", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str24001() As String
        Get
            Return ResourceManager.GetString("str24001", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str24002() As String
        Get
            Return ResourceManager.GetString("str24002", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str24003() As String
        Get
            Return ResourceManager.GetString("str24003", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str24004() As String
        Get
            Return ResourceManager.GetString("str24004", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str24005() As String
        Get
            Return ResourceManager.GetString("str24005", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str24006() As String
        Get
            Return ResourceManager.GetString("str24006", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str24007() As String
        Get
            Return ResourceManager.GetString("str24007", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str24008() As String
        Get
            Return ResourceManager.GetString("str24008", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str24009() As String
        Get
            Return ResourceManager.GetString("str24009", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str241() As String
        Get
            Return ResourceManager.GetString("str241", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str24010() As String
        Get
            Return ResourceManager.GetString("str24010", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str24011() As String
        Get
            Return ResourceManager.GetString("str24011", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str24012() As String
        Get
            Return ResourceManager.GetString("str24012", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str24013() As String
        Get
            Return ResourceManager.GetString("str24013", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str24014() As String
        Get
            Return ResourceManager.GetString("str24014", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str24015() As String
        Get
            Return ResourceManager.GetString("str24015", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str24016() As String
        Get
            Return ResourceManager.GetString("str24016", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str24017() As String
        Get
            Return ResourceManager.GetString("str24017", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str24018() As String
        Get
            Return ResourceManager.GetString("str24018", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str24019() As String
        Get
            Return ResourceManager.GetString("str24019", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str242() As String
        Get
            Return ResourceManager.GetString("str242", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str24020() As String
        Get
            Return ResourceManager.GetString("str24020", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str24021() As String
        Get
            Return ResourceManager.GetString("str24021", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str24022() As String
        Get
            Return ResourceManager.GetString("str24022", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str24023() As String
        Get
            Return ResourceManager.GetString("str24023", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str24027() As String
        Get
            Return ResourceManager.GetString("str24027", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str24028() As String
        Get
            Return ResourceManager.GetString("str24028", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str24029() As String
        Get
            Return ResourceManager.GetString("str24029", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str243() As String
        Get
            Return ResourceManager.GetString("str243", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str24030() As String
        Get
            Return ResourceManager.GetString("str24030", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str24031() As String
        Get
            Return ResourceManager.GetString("str24031", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str24032() As String
        Get
            Return ResourceManager.GetString("str24032", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str24033() As String
        Get
            Return ResourceManager.GetString("str24033", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str24034() As String
        Get
            Return ResourceManager.GetString("str24034", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str24035() As String
        Get
            Return ResourceManager.GetString("str24035", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str24036() As String
        Get
            Return ResourceManager.GetString("str24036", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str24037() As String
        Get
            Return ResourceManager.GetString("str24037", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str24038() As String
        Get
            Return ResourceManager.GetString("str24038", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str24039() As String
        Get
            Return ResourceManager.GetString("str24039", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str244() As String
        Get
            Return ResourceManager.GetString("str244", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str24040() As String
        Get
            Return ResourceManager.GetString("str24040", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str24041() As String
        Get
            Return ResourceManager.GetString("str24041", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str24042() As String
        Get
            Return ResourceManager.GetString("str24042", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str24043() As String
        Get
            Return ResourceManager.GetString("str24043", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str24044() As String
        Get
            Return ResourceManager.GetString("str24044", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str24045() As String
        Get
            Return ResourceManager.GetString("str24045", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str24046() As String
        Get
            Return ResourceManager.GetString("str24046", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str24047() As String
        Get
            Return ResourceManager.GetString("str24047", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str24048() As String
        Get
            Return ResourceManager.GetString("str24048", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str24049() As String
        Get
            Return ResourceManager.GetString("str24049", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str245() As String
        Get
            Return ResourceManager.GetString("str245", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str24050() As String
        Get
            Return ResourceManager.GetString("str24050", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str24051() As String
        Get
            Return ResourceManager.GetString("str24051", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str24052() As String
        Get
            Return ResourceManager.GetString("str24052", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str24053() As String
        Get
            Return ResourceManager.GetString("str24053", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str24054() As String
        Get
            Return ResourceManager.GetString("str24054", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str24055() As String
        Get
            Return ResourceManager.GetString("str24055", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str24056() As String
        Get
            Return ResourceManager.GetString("str24056", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str24057() As String
        Get
            Return ResourceManager.GetString("str24057", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str24058() As String
        Get
            Return ResourceManager.GetString("str24058", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str24059() As String
        Get
            Return ResourceManager.GetString("str24059", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str246() As String
        Get
            Return ResourceManager.GetString("str246", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str24060() As String
        Get
            Return ResourceManager.GetString("str24060", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str247() As String
        Get
            Return ResourceManager.GetString("str247", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str248() As String
        Get
            Return ResourceManager.GetString("str248", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str249() As String
        Get
            Return ResourceManager.GetString("str249", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str25() As String
        Get
            Return ResourceManager.GetString("str25", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str250() As String
        Get
            Return ResourceManager.GetString("str250", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str25001() As String
        Get
            Return ResourceManager.GetString("str25001", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str25002() As String
        Get
            Return ResourceManager.GetString("str25002", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str25003() As String
        Get
            Return ResourceManager.GetString("str25003", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str25004() As String
        Get
            Return ResourceManager.GetString("str25004", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str25005() As String
        Get
            Return ResourceManager.GetString("str25005", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str25006() As String
        Get
            Return ResourceManager.GetString("str25006", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str25007() As String
        Get
            Return ResourceManager.GetString("str25007", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str25008() As String
        Get
            Return ResourceManager.GetString("str25008", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str25009() As String
        Get
            Return ResourceManager.GetString("str25009", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str251() As String
        Get
            Return ResourceManager.GetString("str251", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str25010() As String
        Get
            Return ResourceManager.GetString("str25010", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str25011() As String
        Get
            Return ResourceManager.GetString("str25011", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str25012() As String
        Get
            Return ResourceManager.GetString("str25012", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str25013() As String
        Get
            Return ResourceManager.GetString("str25013", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str25014() As String
        Get
            Return ResourceManager.GetString("str25014", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str25015() As String
        Get
            Return ResourceManager.GetString("str25015", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str25016() As String
        Get
            Return ResourceManager.GetString("str25016", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str252() As String
        Get
            Return ResourceManager.GetString("str252", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str25017() As String
        Get
            Return ResourceManager.GetString("str25017", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str25018() As String
        Get
            Return ResourceManager.GetString("str25018", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str25019() As String
        Get
            Return ResourceManager.GetString("str25019", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str25020() As String
        Get
            Return ResourceManager.GetString("str25020", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str25021() As String
        Get
            Return ResourceManager.GetString("str25021", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str25022() As String
        Get
            Return ResourceManager.GetString("str25022", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str25023() As String
        Get
            Return ResourceManager.GetString("str25023", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str25024() As String
        Get
            Return ResourceManager.GetString("str25024", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str25025() As String
        Get
            Return ResourceManager.GetString("str25025", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str25026() As String
        Get
            Return ResourceManager.GetString("str25026", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str25027() As String
        Get
            Return ResourceManager.GetString("str25027", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str25028() As String
        Get
            Return ResourceManager.GetString("str25028", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str25029() As String
        Get
            Return ResourceManager.GetString("str25029", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str253() As String
        Get
            Return ResourceManager.GetString("str253", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str25030() As String
        Get
            Return ResourceManager.GetString("str25030", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str25031() As String
        Get
            Return ResourceManager.GetString("str25031", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str25032() As String
        Get
            Return ResourceManager.GetString("str25032", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str25033() As String
        Get
            Return ResourceManager.GetString("str25033", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str25034() As String
        Get
            Return ResourceManager.GetString("str25034", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str25035() As String
        Get
            Return ResourceManager.GetString("str25035", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str25036() As String
        Get
            Return ResourceManager.GetString("str25036", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str25037() As String
        Get
            Return ResourceManager.GetString("str25037", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str25038() As String
        Get
            Return ResourceManager.GetString("str25038", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str25039() As String
        Get
            Return ResourceManager.GetString("str25039", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str25040() As String
        Get
            Return ResourceManager.GetString("str25040", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str25041() As String
        Get
            Return ResourceManager.GetString("str25041", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str25042() As String
        Get
            Return ResourceManager.GetString("str25042", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str25043() As String
        Get
            Return ResourceManager.GetString("str25043", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str25044() As String
        Get
            Return ResourceManager.GetString("str25044", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str25045() As String
        Get
            Return ResourceManager.GetString("str25045", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str25046() As String
        Get
            Return ResourceManager.GetString("str25046", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str25047() As String
        Get
            Return ResourceManager.GetString("str25047", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str25048() As String
        Get
            Return ResourceManager.GetString("str25048", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str25049() As String
        Get
            Return ResourceManager.GetString("str25049", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str25050() As String
        Get
            Return ResourceManager.GetString("str25050", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str25051() As String
        Get
            Return ResourceManager.GetString("str25051", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str25052() As String
        Get
            Return ResourceManager.GetString("str25052", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str26() As String
        Get
            Return ResourceManager.GetString("str26", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str27() As String
        Get
            Return ResourceManager.GetString("str27", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str28() As String
        Get
            Return ResourceManager.GetString("str28", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str29() As String
        Get
            Return ResourceManager.GetString("str29", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str3() As String
        Get
            Return ResourceManager.GetString("str3", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str30() As String
        Get
            Return ResourceManager.GetString("str30", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str30001() As String
        Get
            Return ResourceManager.GetString("str30001", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str30002() As String
        Get
            Return ResourceManager.GetString("str30002", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str30003() As String
        Get
            Return ResourceManager.GetString("str30003", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str30004() As String
        Get
            Return ResourceManager.GetString("str30004", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str30005() As String
        Get
            Return ResourceManager.GetString("str30005", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str30006() As String
        Get
            Return ResourceManager.GetString("str30006", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str30007() As String
        Get
            Return ResourceManager.GetString("str30007", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str30008() As String
        Get
            Return ResourceManager.GetString("str30008", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str30009() As String
        Get
            Return ResourceManager.GetString("str30009", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str3001() As String
        Get
            Return ResourceManager.GetString("str3001", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str30010() As String
        Get
            Return ResourceManager.GetString("str30010", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str30011() As String
        Get
            Return ResourceManager.GetString("str30011", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str30012() As String
        Get
            Return ResourceManager.GetString("str30012", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str30013() As String
        Get
            Return ResourceManager.GetString("str30013", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str30014() As String
        Get
            Return ResourceManager.GetString("str30014", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str30015() As String
        Get
            Return ResourceManager.GetString("str30015", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str30016() As String
        Get
            Return ResourceManager.GetString("str30016", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str30017() As String
        Get
            Return ResourceManager.GetString("str30017", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str30018() As String
        Get
            Return ResourceManager.GetString("str30018", resourceCulture)
        End Get
    End Property
End Class
