Namespace My.Resources

    Partial Friend Module Resources

        '''<summary>
        '''  Zoekt een gelokaliseerde tekenreeks die str22085 heet.
        '''</summary>
        Friend ReadOnly Property str22085() As String
            Get
                Return ResourceManager.GetString("str22085", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Zoekt een gelokaliseerde tekenreeks die str22086 heet.
        '''</summary>
        Friend ReadOnly Property str22086() As String
            Get
                Return ResourceManager.GetString("str22086", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Zoekt een gelokaliseerde tekenreeks die str22087 heet.
        '''</summary>
        Friend ReadOnly Property str22087() As String
            Get
                Return ResourceManager.GetString("str22087", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Zoekt een gelokaliseerde tekenreeks die str22088 heet.
        '''</summary>
        Friend ReadOnly Property str22088() As String
            Get
                Return ResourceManager.GetString("str22088", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Zoekt een gelokaliseerde tekenreeks die str22089 heet.
        '''</summary>
        Friend ReadOnly Property str22089() As String
            Get
                Return ResourceManager.GetString("str22089", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Zoekt een gelokaliseerde tekenreeks die str22090 heet.
        '''</summary>
        Friend ReadOnly Property str22090() As String
            Get
                Return ResourceManager.GetString("str22090", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Zoekt een gelokaliseerde tekenreeks die str22091 heet.
        '''</summary>
        Friend ReadOnly Property str22091() As String
            Get
                Return ResourceManager.GetString("str22091", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Zoekt een gelokaliseerde tekenreeks die str22092 heet.
        '''</summary>
        Friend ReadOnly Property str22092() As String
            Get
                Return ResourceManager.GetString("str22092", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Zoekt een gelokaliseerde tekenreeks die str22093 heet.
        '''</summary>
        Friend ReadOnly Property str22093() As String
            Get
                Return ResourceManager.GetString("str22093", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Zoekt een gelokaliseerde tekenreeks die str22094 heet.
        '''</summary>
        Friend ReadOnly Property str22094() As String
            Get
                Return ResourceManager.GetString("str22094", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Zoekt een gelokaliseerde tekenreeks die str22095 heet.
        '''</summary>
        Friend ReadOnly Property str22095() As String
            Get
                Return ResourceManager.GetString("str22095", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Zoekt een gelokaliseerde tekenreeks die str22096 heet.
        '''</summary>
        Friend ReadOnly Property str22096() As String
            Get
                Return ResourceManager.GetString("str22096", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Zoekt een gelokaliseerde tekenreeks die str22097 heet.
        '''</summary>
        Friend ReadOnly Property str22097() As String
            Get
                Return ResourceManager.GetString("str22097", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Zoekt een gelokaliseerde tekenreeks die str22098 heet.
        '''</summary>
        Friend ReadOnly Property str22098() As String
            Get
                Return ResourceManager.GetString("str22098", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Zoekt een gelokaliseerde tekenreeks die str22099 heet.
        '''</summary>
        Friend ReadOnly Property str22099() As String
            Get
                Return ResourceManager.GetString("str22099", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Zoekt een gelokaliseerde tekenreeks die str221 heet.
        '''</summary>
        Friend ReadOnly Property str221() As String
            Get
                Return ResourceManager.GetString("str221", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Zoekt een gelokaliseerde tekenreeks die str22100 heet.
        '''</summary>
        Friend ReadOnly Property str22100() As String
            Get
                Return ResourceManager.GetString("str22100", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Zoekt een gelokaliseerde tekenreeks die str222 heet.
        '''</summary>
        Friend ReadOnly Property str222() As String
            Get
                Return ResourceManager.GetString("str222", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Zoekt een gelokaliseerde tekenreeks die str22201 heet.
        '''</summary>
        Friend ReadOnly Property str22201() As String
            Get
                Return ResourceManager.GetString("str22201", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Zoekt een gelokaliseerde tekenreeks die str223 heet.
        '''</summary>
        Friend ReadOnly Property str223() As String
            Get
                Return ResourceManager.GetString("str223", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Zoekt een gelokaliseerde tekenreeks die str224 heet.
        '''</summary>
        Friend ReadOnly Property str224() As String
            Get
                Return ResourceManager.GetString("str224", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Zoekt een gelokaliseerde tekenreeks die str225 heet.
        '''</summary>
        Friend ReadOnly Property str225() As String
            Get
                Return ResourceManager.GetString("str225", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Zoekt een gelokaliseerde tekenreeks die str226 heet.
        '''</summary>
        Friend ReadOnly Property str226() As String
            Get
                Return ResourceManager.GetString("str226", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Zoekt een gelokaliseerde tekenreeks die str227 heet.
        '''</summary>
        Friend ReadOnly Property str227() As String
            Get
                Return ResourceManager.GetString("str227", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Zoekt een gelokaliseerde tekenreeks die str228 heet.
        '''</summary>
        Friend ReadOnly Property str228() As String
            Get
                Return ResourceManager.GetString("str228", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Zoekt een gelokaliseerde tekenreeks die str229 heet.
        '''</summary>
        Friend ReadOnly Property str229() As String
            Get
                Return ResourceManager.GetString("str229", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Zoekt een gelokaliseerde tekenreeks die str23 heet.
        '''</summary>
        Friend ReadOnly Property str23() As String
            Get
                Return ResourceManager.GetString("str23", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Zoekt een gelokaliseerde tekenreeks die str230 heet.
        '''</summary>
        Friend ReadOnly Property str230() As String
            Get
                Return ResourceManager.GetString("str230", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Zoekt een gelokaliseerde tekenreeks die str23001 heet.
        '''</summary>
        Friend ReadOnly Property str23001() As String
            Get
                Return ResourceManager.GetString("str23001", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Zoekt een gelokaliseerde tekenreeks die str23002 heet.
        '''</summary>
        Friend ReadOnly Property str23002() As String
            Get
                Return ResourceManager.GetString("str23002", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Zoekt een gelokaliseerde tekenreeks die str23003 heet.
        '''</summary>
        Friend ReadOnly Property str23003() As String
            Get
                Return ResourceManager.GetString("str23003", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Zoekt een gelokaliseerde tekenreeks die str231 heet.
        '''</summary>
        Friend ReadOnly Property str231() As String
            Get
                Return ResourceManager.GetString("str231", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Zoekt een gelokaliseerde tekenreeks die str232 heet.
        '''</summary>
        Friend ReadOnly Property str232() As String
            Get
                Return ResourceManager.GetString("str232", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Zoekt een gelokaliseerde tekenreeks die str24 heet.
        '''</summary>
        Friend ReadOnly Property str24() As String
            Get
                Return ResourceManager.GetString("str24", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Zoekt een gelokaliseerde tekenreeks die str24001 heet.
        '''</summary>
        Friend ReadOnly Property str24001() As String
            Get
                Return ResourceManager.GetString("str24001", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Zoekt een gelokaliseerde tekenreeks die str24002 heet.
        '''</summary>
        Friend ReadOnly Property str24002() As String
            Get
                Return ResourceManager.GetString("str24002", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Zoekt een gelokaliseerde tekenreeks die str24003 heet.
        '''</summary>
        Friend ReadOnly Property str24003() As String
            Get
                Return ResourceManager.GetString("str24003", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Zoekt een gelokaliseerde tekenreeks die str24004 heet.
        '''</summary>
        Friend ReadOnly Property str24004() As String
            Get
                Return ResourceManager.GetString("str24004", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Zoekt een gelokaliseerde tekenreeks die str24005 heet.
        '''</summary>
        Friend ReadOnly Property str24005() As String
            Get
                Return ResourceManager.GetString("str24005", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Zoekt een gelokaliseerde tekenreeks die str24006 heet.
        '''</summary>
        Friend ReadOnly Property str24006() As String
            Get
                Return ResourceManager.GetString("str24006", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Zoekt een gelokaliseerde tekenreeks die str24007 heet.
        '''</summary>
        Friend ReadOnly Property str24007() As String
            Get
                Return ResourceManager.GetString("str24007", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Zoekt een gelokaliseerde tekenreeks die str24008 heet.
        '''</summary>
        Friend ReadOnly Property str24008() As String
            Get
                Return ResourceManager.GetString("str24008", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Zoekt een gelokaliseerde tekenreeks die str24009 heet.
        '''</summary>
        Friend ReadOnly Property str24009() As String
            Get
                Return ResourceManager.GetString("str24009", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Zoekt een gelokaliseerde tekenreeks die str24010 heet.
        '''</summary>
        Friend ReadOnly Property str24010() As String
            Get
                Return ResourceManager.GetString("str24010", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Zoekt een gelokaliseerde tekenreeks die str24011 heet.
        '''</summary>
        Friend ReadOnly Property str24011() As String
            Get
                Return ResourceManager.GetString("str24011", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Zoekt een gelokaliseerde tekenreeks die str24012 heet.
        '''</summary>
        Friend ReadOnly Property str24012() As String
            Get
                Return ResourceManager.GetString("str24012", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Zoekt een gelokaliseerde tekenreeks die str24013 heet.
        '''</summary>
        Friend ReadOnly Property str24013() As String
            Get
                Return ResourceManager.GetString("str24013", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Zoekt een gelokaliseerde tekenreeks die str24014 heet.
        '''</summary>
        Friend ReadOnly Property str24014() As String
            Get
                Return ResourceManager.GetString("str24014", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Zoekt een gelokaliseerde tekenreeks die str24015 heet.
        '''</summary>
        Friend ReadOnly Property str24015() As String
            Get
                Return ResourceManager.GetString("str24015", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Zoekt een gelokaliseerde tekenreeks die str24016 heet.
        '''</summary>
        Friend ReadOnly Property str24016() As String
            Get
                Return ResourceManager.GetString("str24016", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Zoekt een gelokaliseerde tekenreeks die str24017 heet.
        '''</summary>
        Friend ReadOnly Property str24017() As String
            Get
                Return ResourceManager.GetString("str24017", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Zoekt een gelokaliseerde tekenreeks die str24018 heet.
        '''</summary>
        Friend ReadOnly Property str24018() As String
            Get
                Return ResourceManager.GetString("str24018", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Zoekt een gelokaliseerde tekenreeks die str24019 heet.
        '''</summary>
        Friend ReadOnly Property str24019() As String
            Get
                Return ResourceManager.GetString("str24019", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Zoekt een gelokaliseerde tekenreeks die str24020 heet.
        '''</summary>
        Friend ReadOnly Property str24020() As String
            Get
                Return ResourceManager.GetString("str24020", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Zoekt een gelokaliseerde tekenreeks die str24021 heet.
        '''</summary>
        Friend ReadOnly Property str24021() As String
            Get
                Return ResourceManager.GetString("str24021", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Zoekt een gelokaliseerde tekenreeks die str24022 heet.
        '''</summary>
        Friend ReadOnly Property str24022() As String
            Get
                Return ResourceManager.GetString("str24022", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Zoekt een gelokaliseerde tekenreeks die str24023 heet.
        '''</summary>
        Friend ReadOnly Property str24023() As String
            Get
                Return ResourceManager.GetString("str24023", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Zoekt een gelokaliseerde tekenreeks die str24027 heet.
        '''</summary>
        Friend ReadOnly Property str24027() As String
            Get
                Return ResourceManager.GetString("str24027", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Zoekt een gelokaliseerde tekenreeks die str24028 heet.
        '''</summary>
        Friend ReadOnly Property str24028() As String
            Get
                Return ResourceManager.GetString("str24028", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Zoekt een gelokaliseerde tekenreeks die str24029 heet.
        '''</summary>
        Friend ReadOnly Property str24029() As String
            Get
                Return ResourceManager.GetString("str24029", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Zoekt een gelokaliseerde tekenreeks die str24030 heet.
        '''</summary>
        Friend ReadOnly Property str24030() As String
            Get
                Return ResourceManager.GetString("str24030", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Zoekt een gelokaliseerde tekenreeks die str24031 heet.
        '''</summary>
        Friend ReadOnly Property str24031() As String
            Get
                Return ResourceManager.GetString("str24031", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Zoekt een gelokaliseerde tekenreeks die str24032 heet.
        '''</summary>
        Friend ReadOnly Property str24032() As String
            Get
                Return ResourceManager.GetString("str24032", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Zoekt een gelokaliseerde tekenreeks die str24033 heet.
        '''</summary>
        Friend ReadOnly Property str24033() As String
            Get
                Return ResourceManager.GetString("str24033", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Zoekt een gelokaliseerde tekenreeks die str24034 heet.
        '''</summary>
        Friend ReadOnly Property str24034() As String
            Get
                Return ResourceManager.GetString("str24034", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Zoekt een gelokaliseerde tekenreeks die str24035 heet.
        '''</summary>
        Friend ReadOnly Property str24035() As String
            Get
                Return ResourceManager.GetString("str24035", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Zoekt een gelokaliseerde tekenreeks die str24036 heet.
        '''</summary>
        Friend ReadOnly Property str24036() As String
            Get
                Return ResourceManager.GetString("str24036", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Zoekt een gelokaliseerde tekenreeks die str24037 heet.
        '''</summary>
        Friend ReadOnly Property str24037() As String
            Get
                Return ResourceManager.GetString("str24037", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Zoekt een gelokaliseerde tekenreeks die str24038 heet.
        '''</summary>
        Friend ReadOnly Property str24038() As String
            Get
                Return ResourceManager.GetString("str24038", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Zoekt een gelokaliseerde tekenreeks die str24039 heet.
        '''</summary>
        Friend ReadOnly Property str24039() As String
            Get
                Return ResourceManager.GetString("str24039", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Zoekt een gelokaliseerde tekenreeks die str24040 heet.
        '''</summary>
        Friend ReadOnly Property str24040() As String
            Get
                Return ResourceManager.GetString("str24040", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Zoekt een gelokaliseerde tekenreeks die str24041 heet.
        '''</summary>
        Friend ReadOnly Property str24041() As String
            Get
                Return ResourceManager.GetString("str24041", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Zoekt een gelokaliseerde tekenreeks die str24042 heet.
        '''</summary>
        Friend ReadOnly Property str24042() As String
            Get
                Return ResourceManager.GetString("str24042", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Zoekt een gelokaliseerde tekenreeks die str24043 heet.
        '''</summary>
        Friend ReadOnly Property str24043() As String
            Get
                Return ResourceManager.GetString("str24043", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Zoekt een gelokaliseerde tekenreeks die str24044 heet.
        '''</summary>
        Friend ReadOnly Property str24044() As String
            Get
                Return ResourceManager.GetString("str24044", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Zoekt een gelokaliseerde tekenreeks die str24045 heet.
        '''</summary>
        Friend ReadOnly Property str24045() As String
            Get
                Return ResourceManager.GetString("str24045", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Zoekt een gelokaliseerde tekenreeks die str24046 heet.
        '''</summary>
        Friend ReadOnly Property str24046() As String
            Get
                Return ResourceManager.GetString("str24046", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Zoekt een gelokaliseerde tekenreeks die str24047 heet.
        '''</summary>
        Friend ReadOnly Property str24047() As String
            Get
                Return ResourceManager.GetString("str24047", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Zoekt een gelokaliseerde tekenreeks die str24048 heet.
        '''</summary>
        Friend ReadOnly Property str24048() As String
            Get
                Return ResourceManager.GetString("str24048", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Zoekt een gelokaliseerde tekenreeks die str24049 heet.
        '''</summary>
        Friend ReadOnly Property str24049() As String
            Get
                Return ResourceManager.GetString("str24049", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Zoekt een gelokaliseerde tekenreeks die str24050 heet.
        '''</summary>
        Friend ReadOnly Property str24050() As String
            Get
                Return ResourceManager.GetString("str24050", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Zoekt een gelokaliseerde tekenreeks die str24051 heet.
        '''</summary>
        Friend ReadOnly Property str24051() As String
            Get
                Return ResourceManager.GetString("str24051", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Zoekt een gelokaliseerde tekenreeks die str24052 heet.
        '''</summary>
        Friend ReadOnly Property str24052() As String
            Get
                Return ResourceManager.GetString("str24052", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Zoekt een gelokaliseerde tekenreeks die str24053 heet.
        '''</summary>
        Friend ReadOnly Property str24053() As String
            Get
                Return ResourceManager.GetString("str24053", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Zoekt een gelokaliseerde tekenreeks die str24054 heet.
        '''</summary>
        Friend ReadOnly Property str24054() As String
            Get
                Return ResourceManager.GetString("str24054", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Zoekt een gelokaliseerde tekenreeks die str25 heet.
        '''</summary>
        Friend ReadOnly Property str25() As String
            Get
                Return ResourceManager.GetString("str25", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Zoekt een gelokaliseerde tekenreeks die str25001 heet.
        '''</summary>
        Friend ReadOnly Property str25001() As String
            Get
                Return ResourceManager.GetString("str25001", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Zoekt een gelokaliseerde tekenreeks die str25002 heet.
        '''</summary>
        Friend ReadOnly Property str25002() As String
            Get
                Return ResourceManager.GetString("str25002", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Zoekt een gelokaliseerde tekenreeks die str25003 heet.
        '''</summary>
        Friend ReadOnly Property str25003() As String
            Get
                Return ResourceManager.GetString("str25003", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Zoekt een gelokaliseerde tekenreeks die str25004 heet.
        '''</summary>
        Friend ReadOnly Property str25004() As String
            Get
                Return ResourceManager.GetString("str25004", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Zoekt een gelokaliseerde tekenreeks die str25005 heet.
        '''</summary>
        Friend ReadOnly Property str25005() As String
            Get
                Return ResourceManager.GetString("str25005", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Zoekt een gelokaliseerde tekenreeks die str25006 heet.
        '''</summary>
        Friend ReadOnly Property str25006() As String
            Get
                Return ResourceManager.GetString("str25006", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Zoekt een gelokaliseerde tekenreeks die str25007 heet.
        '''</summary>
        Friend ReadOnly Property str25007() As String
            Get
                Return ResourceManager.GetString("str25007", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Zoekt een gelokaliseerde tekenreeks die str25008 heet.
        '''</summary>
        Friend ReadOnly Property str25008() As String
            Get
                Return ResourceManager.GetString("str25008", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Zoekt een gelokaliseerde tekenreeks die str25009 heet.
        '''</summary>
        Friend ReadOnly Property str25009() As String
            Get
                Return ResourceManager.GetString("str25009", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Zoekt een gelokaliseerde tekenreeks die str25010 heet.
        '''</summary>
        Friend ReadOnly Property str25010() As String
            Get
                Return ResourceManager.GetString("str25010", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Zoekt een gelokaliseerde tekenreeks die str25011 heet.
        '''</summary>
        Friend ReadOnly Property str25011() As String
            Get
                Return ResourceManager.GetString("str25011", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Zoekt een gelokaliseerde tekenreeks die str25012 heet.
        '''</summary>
        Friend ReadOnly Property str25012() As String
            Get
                Return ResourceManager.GetString("str25012", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Zoekt een gelokaliseerde tekenreeks die str25013 heet.
        '''</summary>
        Friend ReadOnly Property str25013() As String
            Get
                Return ResourceManager.GetString("str25013", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Zoekt een gelokaliseerde tekenreeks die str25014 heet.
        '''</summary>
        Friend ReadOnly Property str25014() As String
            Get
                Return ResourceManager.GetString("str25014", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Zoekt een gelokaliseerde tekenreeks die str25015 heet.
        '''</summary>
        Friend ReadOnly Property str25015() As String
            Get
                Return ResourceManager.GetString("str25015", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Zoekt een gelokaliseerde tekenreeks die str25016 heet.
        '''</summary>
        Friend ReadOnly Property str25016() As String
            Get
                Return ResourceManager.GetString("str25016", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Zoekt een gelokaliseerde tekenreeks die str25017 heet.
        '''</summary>
        Friend ReadOnly Property str25017() As String
            Get
                Return ResourceManager.GetString("str25017", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Zoekt een gelokaliseerde tekenreeks die str25018 heet.
        '''</summary>
        Friend ReadOnly Property str25018() As String
            Get
                Return ResourceManager.GetString("str25018", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Zoekt een gelokaliseerde tekenreeks die str25019 heet.
        '''</summary>
        Friend ReadOnly Property str25019() As String
            Get
                Return ResourceManager.GetString("str25019", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Zoekt een gelokaliseerde tekenreeks die str25020 heet.
        '''</summary>
        Friend ReadOnly Property str25020() As String
            Get
                Return ResourceManager.GetString("str25020", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Zoekt een gelokaliseerde tekenreeks die str25021 heet.
        '''</summary>
        Friend ReadOnly Property str25021() As String
            Get
                Return ResourceManager.GetString("str25021", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Zoekt een gelokaliseerde tekenreeks die str25022 heet.
        '''</summary>
        Friend ReadOnly Property str25022() As String
            Get
                Return ResourceManager.GetString("str25022", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Zoekt een gelokaliseerde tekenreeks die str25023 heet.
        '''</summary>
        Friend ReadOnly Property str25023() As String
            Get
                Return ResourceManager.GetString("str25023", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Zoekt een gelokaliseerde tekenreeks die str25024 heet.
        '''</summary>
        Friend ReadOnly Property str25024() As String
            Get
                Return ResourceManager.GetString("str25024", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Zoekt een gelokaliseerde tekenreeks die str25025 heet.
        '''</summary>
        Friend ReadOnly Property str25025() As String
            Get
                Return ResourceManager.GetString("str25025", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Zoekt een gelokaliseerde tekenreeks die str25026 heet.
        '''</summary>
        Friend ReadOnly Property str25026() As String
            Get
                Return ResourceManager.GetString("str25026", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Zoekt een gelokaliseerde tekenreeks die str25027 heet.
        '''</summary>
        Friend ReadOnly Property str25027() As String
            Get
                Return ResourceManager.GetString("str25027", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Zoekt een gelokaliseerde tekenreeks die str25028 heet.
        '''</summary>
        Friend ReadOnly Property str25028() As String
            Get
                Return ResourceManager.GetString("str25028", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Zoekt een gelokaliseerde tekenreeks die str25029 heet.
        '''</summary>
        Friend ReadOnly Property str25029() As String
            Get
                Return ResourceManager.GetString("str25029", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Zoekt een gelokaliseerde tekenreeks die str25030 heet.
        '''</summary>
        Friend ReadOnly Property str25030() As String
            Get
                Return ResourceManager.GetString("str25030", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Zoekt een gelokaliseerde tekenreeks die str25031 heet.
        '''</summary>
        Friend ReadOnly Property str25031() As String
            Get
                Return ResourceManager.GetString("str25031", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Zoekt een gelokaliseerde tekenreeks die str25032 heet.
        '''</summary>
        Friend ReadOnly Property str25032() As String
            Get
                Return ResourceManager.GetString("str25032", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Zoekt een gelokaliseerde tekenreeks die str25033 heet.
        '''</summary>
        Friend ReadOnly Property str25033() As String
            Get
                Return ResourceManager.GetString("str25033", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Zoekt een gelokaliseerde tekenreeks die str25034 heet.
        '''</summary>
        Friend ReadOnly Property str25034() As String
            Get
                Return ResourceManager.GetString("str25034", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Zoekt een gelokaliseerde tekenreeks die str25035 heet.
        '''</summary>
        Friend ReadOnly Property str25035() As String
            Get
                Return ResourceManager.GetString("str25035", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Zoekt een gelokaliseerde tekenreeks die str25036 heet.
        '''</summary>
        Friend ReadOnly Property str25036() As String
            Get
                Return ResourceManager.GetString("str25036", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Zoekt een gelokaliseerde tekenreeks die str25037 heet.
        '''</summary>
        Friend ReadOnly Property str25037() As String
            Get
                Return ResourceManager.GetString("str25037", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Zoekt een gelokaliseerde tekenreeks die str26 heet.
        '''</summary>
        Friend ReadOnly Property str26() As String
            Get
                Return ResourceManager.GetString("str26", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Zoekt een gelokaliseerde tekenreeks die str27 heet.
        '''</summary>
        Friend ReadOnly Property str27() As String
            Get
                Return ResourceManager.GetString("str27", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Zoekt een gelokaliseerde tekenreeks die str28 heet.
        '''</summary>
        Friend ReadOnly Property str28() As String
            Get
                Return ResourceManager.GetString("str28", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Zoekt een gelokaliseerde tekenreeks die str29 heet.
        '''</summary>
        Friend ReadOnly Property str29() As String
            Get
                Return ResourceManager.GetString("str29", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Zoekt een gelokaliseerde tekenreeks die str3 heet.
        '''</summary>
        Friend ReadOnly Property str3() As String
            Get
                Return ResourceManager.GetString("str3", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Zoekt een gelokaliseerde tekenreeks die str30 heet.
        '''</summary>
        Friend ReadOnly Property str30() As String
            Get
                Return ResourceManager.GetString("str30", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Zoekt een gelokaliseerde tekenreeks die str30001 heet.
        '''</summary>
        Friend ReadOnly Property str30001() As String
            Get
                Return ResourceManager.GetString("str30001", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Zoekt een gelokaliseerde tekenreeks die str30002 heet.
        '''</summary>
        Friend ReadOnly Property str30002() As String
            Get
                Return ResourceManager.GetString("str30002", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Zoekt een gelokaliseerde tekenreeks die str30003 heet.
        '''</summary>
        Friend ReadOnly Property str30003() As String
            Get
                Return ResourceManager.GetString("str30003", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Zoekt een gelokaliseerde tekenreeks die str30004 heet.
        '''</summary>
        Friend ReadOnly Property str30004() As String
            Get
                Return ResourceManager.GetString("str30004", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Zoekt een gelokaliseerde tekenreeks die str30005 heet.
        '''</summary>
        Friend ReadOnly Property str30005() As String
            Get
                Return ResourceManager.GetString("str30005", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Zoekt een gelokaliseerde tekenreeks die str30006 heet.
        '''</summary>
        Friend ReadOnly Property str30006() As String
            Get
                Return ResourceManager.GetString("str30006", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Zoekt een gelokaliseerde tekenreeks die str30007 heet.
        '''</summary>
        Friend ReadOnly Property str30007() As String
            Get
                Return ResourceManager.GetString("str30007", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Zoekt een gelokaliseerde tekenreeks die str30008 heet.
        '''</summary>
        Friend ReadOnly Property str30008() As String
            Get
                Return ResourceManager.GetString("str30008", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Zoekt een gelokaliseerde tekenreeks die str30009 heet.
        '''</summary>
        Friend ReadOnly Property str30009() As String
            Get
                Return ResourceManager.GetString("str30009", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Zoekt een gelokaliseerde tekenreeks die str3001 heet.
        '''</summary>
        Friend ReadOnly Property str3001() As String
            Get
                Return ResourceManager.GetString("str3001", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Zoekt een gelokaliseerde tekenreeks die str30010 heet.
        '''</summary>
        Friend ReadOnly Property str30010() As String
            Get
                Return ResourceManager.GetString("str30010", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Zoekt een gelokaliseerde tekenreeks die str30011 heet.
        '''</summary>
        Friend ReadOnly Property str30011() As String
            Get
                Return ResourceManager.GetString("str30011", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Zoekt een gelokaliseerde tekenreeks die str30012 heet.
        '''</summary>
        Friend ReadOnly Property str30012() As String
            Get
                Return ResourceManager.GetString("str30012", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Zoekt een gelokaliseerde tekenreeks die str30013 heet.
        '''</summary>
        Friend ReadOnly Property str30013() As String
            Get
                Return ResourceManager.GetString("str30013", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Zoekt een gelokaliseerde tekenreeks die str30014 heet.
        '''</summary>
        Friend ReadOnly Property str30014() As String
            Get
                Return ResourceManager.GetString("str30014", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Zoekt een gelokaliseerde tekenreeks die str30015 heet.
        '''</summary>
        Friend ReadOnly Property str30015() As String
            Get
                Return ResourceManager.GetString("str30015", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Zoekt een gelokaliseerde tekenreeks die str30016 heet.
        '''</summary>
        Friend ReadOnly Property str30016() As String
            Get
                Return ResourceManager.GetString("str30016", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Zoekt een gelokaliseerde tekenreeks die str30017 heet.
        '''</summary>
        Friend ReadOnly Property str30017() As String
            Get
                Return ResourceManager.GetString("str30017", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Zoekt een gelokaliseerde tekenreeks die str30018 heet.
        '''</summary>
        Friend ReadOnly Property str30018() As String
            Get
                Return ResourceManager.GetString("str30018", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Zoekt een gelokaliseerde tekenreeks die str30019 heet.
        '''</summary>
        Friend ReadOnly Property str30019() As String
            Get
                Return ResourceManager.GetString("str30019", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Zoekt een gelokaliseerde tekenreeks die str3002 heet.
        '''</summary>
        Friend ReadOnly Property str3002() As String
            Get
                Return ResourceManager.GetString("str3002", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Zoekt een gelokaliseerde tekenreeks die str30020 heet.
        '''</summary>
        Friend ReadOnly Property str30020() As String
            Get
                Return ResourceManager.GetString("str30020", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Zoekt een gelokaliseerde tekenreeks die str30021 heet.
        '''</summary>
        Friend ReadOnly Property str30021() As String
            Get
                Return ResourceManager.GetString("str30021", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Zoekt een gelokaliseerde tekenreeks die str30022 heet.
        '''</summary>
        Friend ReadOnly Property str30022() As String
            Get
                Return ResourceManager.GetString("str30022", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Zoekt een gelokaliseerde tekenreeks die str30023 heet.
        '''</summary>
        Friend ReadOnly Property str30023() As String
            Get
                Return ResourceManager.GetString("str30023", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Zoekt een gelokaliseerde tekenreeks die str30024 heet.
        '''</summary>
        Friend ReadOnly Property str30024() As String
            Get
                Return ResourceManager.GetString("str30024", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Zoekt een gelokaliseerde tekenreeks die str30025 heet.
        '''</summary>
        Friend ReadOnly Property str30025() As String
            Get
                Return ResourceManager.GetString("str30025", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Zoekt een gelokaliseerde tekenreeks die str30026 heet.
        '''</summary>
        Friend ReadOnly Property str30026() As String
            Get
                Return ResourceManager.GetString("str30026", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Zoekt een gelokaliseerde tekenreeks die str30027 heet.
        '''</summary>
        Friend ReadOnly Property str30027() As String
            Get
                Return ResourceManager.GetString("str30027", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Zoekt een gelokaliseerde tekenreeks die str30028 heet.
        '''</summary>
        Friend ReadOnly Property str30028() As String
            Get
                Return ResourceManager.GetString("str30028", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Zoekt een gelokaliseerde tekenreeks die str30029 heet.
        '''</summary>
        Friend ReadOnly Property str30029() As String
            Get
                Return ResourceManager.GetString("str30029", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Zoekt een gelokaliseerde tekenreeks die str3003 heet.
        '''</summary>
        Friend ReadOnly Property str3003() As String
            Get
                Return ResourceManager.GetString("str3003", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Zoekt een gelokaliseerde tekenreeks die str30030 heet.
        '''</summary>
        Friend ReadOnly Property str30030() As String
            Get
                Return ResourceManager.GetString("str30030", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Zoekt een gelokaliseerde tekenreeks die str30031 heet.
        '''</summary>
        Friend ReadOnly Property str30031() As String
            Get
                Return ResourceManager.GetString("str30031", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Zoekt een gelokaliseerde tekenreeks die str30032 heet.
        '''</summary>
        Friend ReadOnly Property str30032() As String
            Get
                Return ResourceManager.GetString("str30032", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Zoekt een gelokaliseerde tekenreeks die str30033 heet.
        '''</summary>
        Friend ReadOnly Property str30033() As String
            Get
                Return ResourceManager.GetString("str30033", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Zoekt een gelokaliseerde tekenreeks die str30034 heet.
        '''</summary>
        Friend ReadOnly Property str30034() As String
            Get
                Return ResourceManager.GetString("str30034", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Zoekt een gelokaliseerde tekenreeks die str30035 heet.
        '''</summary>
        Friend ReadOnly Property str30035() As String
            Get
                Return ResourceManager.GetString("str30035", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Zoekt een gelokaliseerde tekenreeks die str30036 heet.
        '''</summary>
        Friend ReadOnly Property str30036() As String
            Get
                Return ResourceManager.GetString("str30036", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Zoekt een gelokaliseerde tekenreeks die str30037 heet.
        '''</summary>
        Friend ReadOnly Property str30037() As String
            Get
                Return ResourceManager.GetString("str30037", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Zoekt een gelokaliseerde tekenreeks die str30038 heet.
        '''</summary>
        Friend ReadOnly Property str30038() As String
            Get
                Return ResourceManager.GetString("str30038", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Zoekt een gelokaliseerde tekenreeks die str30039 heet.
        '''</summary>
        Friend ReadOnly Property str30039() As String
            Get
                Return ResourceManager.GetString("str30039", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Zoekt een gelokaliseerde tekenreeks die str30040 heet.
        '''</summary>
        Friend ReadOnly Property str30040() As String
            Get
                Return ResourceManager.GetString("str30040", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Zoekt een gelokaliseerde tekenreeks die str30041 heet.
        '''</summary>
        Friend ReadOnly Property str30041() As String
            Get
                Return ResourceManager.GetString("str30041", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Zoekt een gelokaliseerde tekenreeks die str30042 heet.
        '''</summary>
        Friend ReadOnly Property str30042() As String
            Get
                Return ResourceManager.GetString("str30042", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Zoekt een gelokaliseerde tekenreeks die str30043 heet.
        '''</summary>
        Friend ReadOnly Property str30043() As String
            Get
                Return ResourceManager.GetString("str30043", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Zoekt een gelokaliseerde tekenreeks die str30044 heet.
        '''</summary>
        Friend ReadOnly Property str30044() As String
            Get
                Return ResourceManager.GetString("str30044", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Zoekt een gelokaliseerde tekenreeks die str30045 heet.
        '''</summary>
        Friend ReadOnly Property str30045() As String
            Get
                Return ResourceManager.GetString("str30045", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Zoekt een gelokaliseerde tekenreeks die str30046 heet.
        '''</summary>
        Friend ReadOnly Property str30046() As String
            Get
                Return ResourceManager.GetString("str30046", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Zoekt een gelokaliseerde tekenreeks die str30047 heet.
        '''</summary>
        Friend ReadOnly Property str30047() As String
            Get
                Return ResourceManager.GetString("str30047", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Zoekt een gelokaliseerde tekenreeks die str30048 heet.
        '''</summary>
        Friend ReadOnly Property str30048() As String
            Get
                Return ResourceManager.GetString("str30048", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Zoekt een gelokaliseerde tekenreeks die str30049 heet.
        '''</summary>
        Friend ReadOnly Property str30049() As String
            Get
                Return ResourceManager.GetString("str30049", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Zoekt een gelokaliseerde tekenreeks die str30050 heet.
        '''</summary>
        Friend ReadOnly Property str30050() As String
            Get
                Return ResourceManager.GetString("str30050", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Zoekt een gelokaliseerde tekenreeks die str30051 heet.
        '''</summary>
        Friend ReadOnly Property str30051() As String
            Get
                Return ResourceManager.GetString("str30051", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Zoekt een gelokaliseerde tekenreeks die str30052 heet.
        '''</summary>
        Friend ReadOnly Property str30052() As String
            Get
                Return ResourceManager.GetString("str30052", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Zoekt een gelokaliseerde tekenreeks die str30053 heet.
        '''</summary>
        Friend ReadOnly Property str30053() As String
            Get
                Return ResourceManager.GetString("str30053", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Zoekt een gelokaliseerde tekenreeks die str30054 heet.
        '''</summary>
        Friend ReadOnly Property str30054() As String
            Get
                Return ResourceManager.GetString("str30054", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Zoekt een gelokaliseerde tekenreeks die str30055 heet.
        '''</summary>
        Friend ReadOnly Property str30055() As String
            Get
                Return ResourceManager.GetString("str30055", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Zoekt een gelokaliseerde tekenreeks die str30056 heet.
        '''</summary>
        Friend ReadOnly Property str30056() As String
            Get
                Return ResourceManager.GetString("str30056", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Zoekt een gelokaliseerde tekenreeks die str30057 heet.
        '''</summary>
        Friend ReadOnly Property str30057() As String
            Get
                Return ResourceManager.GetString("str30057", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Zoekt een gelokaliseerde tekenreeks die str30058 heet.
        '''</summary>
        Friend ReadOnly Property str30058() As String
            Get
                Return ResourceManager.GetString("str30058", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Zoekt een gelokaliseerde tekenreeks die str30059 heet.
        '''</summary>
        Friend ReadOnly Property str30059() As String
            Get
                Return ResourceManager.GetString("str30059", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Zoekt een gelokaliseerde tekenreeks die str30060 heet.
        '''</summary>
        Friend ReadOnly Property str30060() As String
            Get
                Return ResourceManager.GetString("str30060", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Zoekt een gelokaliseerde tekenreeks die str30061 heet.
        '''</summary>
        Friend ReadOnly Property str30061() As String
            Get
                Return ResourceManager.GetString("str30061", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Zoekt een gelokaliseerde tekenreeks die str30062 heet.
        '''</summary>
        Friend ReadOnly Property str30062() As String
            Get
                Return ResourceManager.GetString("str30062", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Zoekt een gelokaliseerde tekenreeks die str30063 heet.
        '''</summary>
        Friend ReadOnly Property str30063() As String
            Get
                Return ResourceManager.GetString("str30063", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Zoekt een gelokaliseerde tekenreeks die str30064 heet.
        '''</summary>
        Friend ReadOnly Property str30064() As String
            Get
                Return ResourceManager.GetString("str30064", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Zoekt een gelokaliseerde tekenreeks die str30065 heet.
        '''</summary>
        Friend ReadOnly Property str30065() As String
            Get
                Return ResourceManager.GetString("str30065", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Zoekt een gelokaliseerde tekenreeks die str30066 heet.
        '''</summary>
        Friend ReadOnly Property str30066() As String
            Get
                Return ResourceManager.GetString("str30066", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Zoekt een gelokaliseerde tekenreeks die str30067 heet.
        '''</summary>
        Friend ReadOnly Property str30067() As String
            Get
                Return ResourceManager.GetString("str30067", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Zoekt een gelokaliseerde tekenreeks die str30068 heet.
        '''</summary>
        Friend ReadOnly Property str30068() As String
            Get
                Return ResourceManager.GetString("str30068", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Zoekt een gelokaliseerde tekenreeks die str30069 heet.
        '''</summary>
        Friend ReadOnly Property str30069() As String
            Get
                Return ResourceManager.GetString("str30069", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Zoekt een gelokaliseerde tekenreeks die str30070 heet.
        '''</summary>
        Friend ReadOnly Property str30070() As String
            Get
                Return ResourceManager.GetString("str30070", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Zoekt een gelokaliseerde tekenreeks die str30071 heet.
        '''</summary>
        Friend ReadOnly Property str30071() As String
            Get
                Return ResourceManager.GetString("str30071", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Zoekt een gelokaliseerde tekenreeks die str30072 heet.
        '''</summary>
        Friend ReadOnly Property str30072() As String
            Get
                Return ResourceManager.GetString("str30072", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Zoekt een gelokaliseerde tekenreeks die str30073 heet.
        '''</summary>
        Friend ReadOnly Property str30073() As String
            Get
                Return ResourceManager.GetString("str30073", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Zoekt een gelokaliseerde tekenreeks die str30074 heet.
        '''</summary>
        Friend ReadOnly Property str30074() As String
            Get
                Return ResourceManager.GetString("str30074", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Zoekt een gelokaliseerde tekenreeks die str30075 heet.
        '''</summary>
        Friend ReadOnly Property str30075() As String
            Get
                Return ResourceManager.GetString("str30075", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Zoekt een gelokaliseerde tekenreeks die str30076 heet.
        '''</summary>
        Friend ReadOnly Property str30076() As String
            Get
                Return ResourceManager.GetString("str30076", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Zoekt een gelokaliseerde tekenreeks die str30077 heet.
        '''</summary>
        Friend ReadOnly Property str30077() As String
            Get
                Return ResourceManager.GetString("str30077", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Zoekt een gelokaliseerde tekenreeks die str30078 heet.
        '''</summary>
        Friend ReadOnly Property str30078() As String
            Get
                Return ResourceManager.GetString("str30078", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Zoekt een gelokaliseerde tekenreeks die str30079 heet.
        '''</summary>
        Friend ReadOnly Property str30079() As String
            Get
                Return ResourceManager.GetString("str30079", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Zoekt een gelokaliseerde tekenreeks die str30080 heet.
        '''</summary>
        Friend ReadOnly Property str30080() As String
            Get
                Return ResourceManager.GetString("str30080", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Zoekt een gelokaliseerde tekenreeks die str30081 heet.
        '''</summary>
        Friend ReadOnly Property str30081() As String
            Get
                Return ResourceManager.GetString("str30081", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Zoekt een gelokaliseerde tekenreeks die str30082 heet.
        '''</summary>
        Friend ReadOnly Property str30082() As String
            Get
                Return ResourceManager.GetString("str30082", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Zoekt een gelokaliseerde tekenreeks die str30083 heet.
        '''</summary>
        Friend ReadOnly Property str30083() As String
            Get
                Return ResourceManager.GetString("str30083", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Zoekt een gelokaliseerde tekenreeks die str30084 heet.
        '''</summary>
        Friend ReadOnly Property str30084() As String
            Get
                Return ResourceManager.GetString("str30084", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Zoekt een gelokaliseerde tekenreeks die str30085 heet.
        '''</summary>
        Friend ReadOnly Property str30085() As String
            Get
                Return ResourceManager.GetString("str30085", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Zoekt een gelokaliseerde tekenreeks die str30086 heet.
        '''</summary>
        Friend ReadOnly Property str30086() As String
            Get
                Return ResourceManager.GetString("str30086", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Zoekt een gelokaliseerde tekenreeks die str30087 heet.
        '''</summary>
        Friend ReadOnly Property str30087() As String
            Get
                Return ResourceManager.GetString("str30087", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Zoekt een gelokaliseerde tekenreeks die str30088 heet.
        '''</summary>
        Friend ReadOnly Property str30088() As String
            Get
                Return ResourceManager.GetString("str30088", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Zoekt een gelokaliseerde tekenreeks die str30089 heet.
        '''</summary>
        Friend ReadOnly Property str30089() As String
            Get
                Return ResourceManager.GetString("str30089", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Zoekt een gelokaliseerde tekenreeks die str30090 heet.
        '''</summary>
        Friend ReadOnly Property str30090() As String
            Get
                Return ResourceManager.GetString("str30090", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Zoekt een gelokaliseerde tekenreeks die str30091 heet.
        '''</summary>
        Friend ReadOnly Property str30091() As String
            Get
                Return ResourceManager.GetString("str30091", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Zoekt een gelokaliseerde tekenreeks die str30092 heet.
        '''</summary>
        Friend ReadOnly Property str30092() As String
            Get
                Return ResourceManager.GetString("str30092", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Zoekt een gelokaliseerde tekenreeks die str30093 heet.
        '''</summary>
        Friend ReadOnly Property str30093() As String
            Get
                Return ResourceManager.GetString("str30093", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Zoekt een gelokaliseerde tekenreeks die str30094 heet.
        '''</summary>
        Friend ReadOnly Property str30094() As String
            Get
                Return ResourceManager.GetString("str30094", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Zoekt een gelokaliseerde tekenreeks die str30095 heet.
        '''</summary>
        Friend ReadOnly Property str30095() As String
            Get
                Return ResourceManager.GetString("str30095", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Zoekt een gelokaliseerde tekenreeks die str30096 heet.
        '''</summary>
        Friend ReadOnly Property str30096() As String
            Get
                Return ResourceManager.GetString("str30096", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Zoekt een gelokaliseerde tekenreeks die str30097 heet.
        '''</summary>
        Friend ReadOnly Property str30097() As String
            Get
                Return ResourceManager.GetString("str30097", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Zoekt een gelokaliseerde tekenreeks die str30098 heet.
        '''</summary>
        Friend ReadOnly Property str30098() As String
            Get
                Return ResourceManager.GetString("str30098", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Zoekt een gelokaliseerde tekenreeks die str30099 heet.
        '''</summary>
        Friend ReadOnly Property str30099() As String
            Get
                Return ResourceManager.GetString("str30099", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Zoekt een gelokaliseerde tekenreeks die str30100 heet.
        '''</summary>
        Friend ReadOnly Property str30100() As String
            Get
                Return ResourceManager.GetString("str30100", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Zoekt een gelokaliseerde tekenreeks die str30101 heet.
        '''</summary>
        Friend ReadOnly Property str30101() As String
            Get
                Return ResourceManager.GetString("str30101", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Zoekt een gelokaliseerde tekenreeks die str30102 heet.
        '''</summary>
        Friend ReadOnly Property str30102() As String
            Get
                Return ResourceManager.GetString("str30102", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Zoekt een gelokaliseerde tekenreeks die str30103 heet.
        '''</summary>
        Friend ReadOnly Property str30103() As String
            Get
                Return ResourceManager.GetString("str30103", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Zoekt een gelokaliseerde tekenreeks die str30104 heet.
        '''</summary>
        Friend ReadOnly Property str30104() As String
            Get
                Return ResourceManager.GetString("str30104", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Zoekt een gelokaliseerde tekenreeks die str30105 heet.
        '''</summary>
        Friend ReadOnly Property str30105() As String
            Get
                Return ResourceManager.GetString("str30105", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Zoekt een gelokaliseerde tekenreeks die str30106 heet.
        '''</summary>
        Friend ReadOnly Property str30106() As String
            Get
                Return ResourceManager.GetString("str30106", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Zoekt een gelokaliseerde tekenreeks die str30107 heet.
        '''</summary>
        Friend ReadOnly Property str30107() As String
            Get
                Return ResourceManager.GetString("str30107", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Zoekt een gelokaliseerde tekenreeks die str30108 heet.
        '''</summary>
        Friend ReadOnly Property str30108() As String
            Get
                Return ResourceManager.GetString("str30108", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Zoekt een gelokaliseerde tekenreeks die str30109 heet.
        '''</summary>
        Friend ReadOnly Property str30109() As String
            Get
                Return ResourceManager.GetString("str30109", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Zoekt een gelokaliseerde tekenreeks die str30110 heet.
        '''</summary>
        Friend ReadOnly Property str30110() As String
            Get
                Return ResourceManager.GetString("str30110", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Zoekt een gelokaliseerde tekenreeks die str30111 heet.
        '''</summary>
        Friend ReadOnly Property str30111() As String
            Get
                Return ResourceManager.GetString("str30111", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Zoekt een gelokaliseerde tekenreeks die str30112 heet.
        '''</summary>
        Friend ReadOnly Property str30112() As String
            Get
                Return ResourceManager.GetString("str30112", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Zoekt een gelokaliseerde tekenreeks die str30113 heet.
        '''</summary>
        Friend ReadOnly Property str30113() As String
            Get
                Return ResourceManager.GetString("str30113", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Zoekt een gelokaliseerde tekenreeks die str30114 heet.
        '''</summary>
        Friend ReadOnly Property str30114() As String
            Get
                Return ResourceManager.GetString("str30114", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Zoekt een gelokaliseerde tekenreeks die str30115 heet.
        '''</summary>
        Friend ReadOnly Property str30115() As String
            Get
                Return ResourceManager.GetString("str30115", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Zoekt een gelokaliseerde tekenreeks die str30116 heet.
        '''</summary>
        Friend ReadOnly Property str30116() As String
            Get
                Return ResourceManager.GetString("str30116", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Zoekt een gelokaliseerde tekenreeks die str30117 heet.
        '''</summary>
        Friend ReadOnly Property str30117() As String
            Get
                Return ResourceManager.GetString("str30117", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Zoekt een gelokaliseerde tekenreeks die str30118 heet.
        '''</summary>
        Friend ReadOnly Property str30118() As String
            Get
                Return ResourceManager.GetString("str30118", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Zoekt een gelokaliseerde tekenreeks die str30119 heet.
        '''</summary>
        Friend ReadOnly Property str30119() As String
            Get
                Return ResourceManager.GetString("str30119", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Zoekt een gelokaliseerde tekenreeks die str30120 heet.
        '''</summary>
        Friend ReadOnly Property str30120() As String
            Get
                Return ResourceManager.GetString("str30120", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Zoekt een gelokaliseerde tekenreeks die str30121 heet.
        '''</summary>
        Friend ReadOnly Property str30121() As String
            Get
                Return ResourceManager.GetString("str30121", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Zoekt een gelokaliseerde tekenreeks die str30122 heet.
        '''</summary>
        Friend ReadOnly Property str30122() As String
            Get
                Return ResourceManager.GetString("str30122", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Zoekt een gelokaliseerde tekenreeks die str30123 heet.
        '''</summary>
        Friend ReadOnly Property str30123() As String
            Get
                Return ResourceManager.GetString("str30123", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Zoekt een gelokaliseerde tekenreeks die str30124 heet.
        '''</summary>
        Friend ReadOnly Property str30124() As String
            Get
                Return ResourceManager.GetString("str30124", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Zoekt een gelokaliseerde tekenreeks die str30125 heet.
        '''</summary>
        Friend ReadOnly Property str30125() As String
            Get
                Return ResourceManager.GetString("str30125", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Zoekt een gelokaliseerde tekenreeks die str30126 heet.
        '''</summary>
        Friend ReadOnly Property str30126() As String
            Get
                Return ResourceManager.GetString("str30126", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Zoekt een gelokaliseerde tekenreeks die str30127 heet.
        '''</summary>
        Friend ReadOnly Property str30127() As String
            Get
                Return ResourceManager.GetString("str30127", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Zoekt een gelokaliseerde tekenreeks die str30128 heet.
        '''</summary>
        Friend ReadOnly Property str30128() As String
            Get
                Return ResourceManager.GetString("str30128", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Zoekt een gelokaliseerde tekenreeks die str30129 heet.
        '''</summary>
        Friend ReadOnly Property str30129() As String
            Get
                Return ResourceManager.GetString("str30129", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Zoekt een gelokaliseerde tekenreeks die str30130 heet.
        '''</summary>
        Friend ReadOnly Property str30130() As String
            Get
                Return ResourceManager.GetString("str30130", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Zoekt een gelokaliseerde tekenreeks die str30131 heet.
        '''</summary>
        Friend ReadOnly Property str30131() As String
            Get
                Return ResourceManager.GetString("str30131", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Zoekt een gelokaliseerde tekenreeks die str30132 heet.
        '''</summary>
        Friend ReadOnly Property str30132() As String
            Get
                Return ResourceManager.GetString("str30132", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Zoekt een gelokaliseerde tekenreeks die str30133 heet.
        '''</summary>
        Friend ReadOnly Property str30133() As String
            Get
                Return ResourceManager.GetString("str30133", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Zoekt een gelokaliseerde tekenreeks die str30134 heet.
        '''</summary>
        Friend ReadOnly Property str30134() As String
            Get
                Return ResourceManager.GetString("str30134", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Zoekt een gelokaliseerde tekenreeks die str30135 heet.
        '''</summary>
        Friend ReadOnly Property str30135() As String
            Get
                Return ResourceManager.GetString("str30135", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Zoekt een gelokaliseerde tekenreeks die str30136 heet.
        '''</summary>
        Friend ReadOnly Property str30136() As String
            Get
                Return ResourceManager.GetString("str30136", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Zoekt een gelokaliseerde tekenreeks die str30137 heet.
        '''</summary>
        Friend ReadOnly Property str30137() As String
            Get
                Return ResourceManager.GetString("str30137", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Zoekt een gelokaliseerde tekenreeks die str30138 heet.
        '''</summary>
        Friend ReadOnly Property str30138() As String
            Get
                Return ResourceManager.GetString("str30138", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Zoekt een gelokaliseerde tekenreeks die str30139 heet.
        '''</summary>
        Friend ReadOnly Property str30139() As String
            Get
                Return ResourceManager.GetString("str30139", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Zoekt een gelokaliseerde tekenreeks die str30140 heet.
        '''</summary>
        Friend ReadOnly Property str30140() As String
            Get
                Return ResourceManager.GetString("str30140", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Zoekt een gelokaliseerde tekenreeks die str30141 heet.
        '''</summary>
        Friend ReadOnly Property str30141() As String
            Get
                Return ResourceManager.GetString("str30141", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Zoekt een gelokaliseerde tekenreeks die str30142 heet.
        '''</summary>
        Friend ReadOnly Property str30142() As String
            Get
                Return ResourceManager.GetString("str30142", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Zoekt een gelokaliseerde tekenreeks die str30143 heet.
        '''</summary>
        Friend ReadOnly Property str30143() As String
            Get
                Return ResourceManager.GetString("str30143", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Zoekt een gelokaliseerde tekenreeks die str30144 heet.
        '''</summary>
        Friend ReadOnly Property str30144() As String
            Get
                Return ResourceManager.GetString("str30144", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Zoekt een gelokaliseerde tekenreeks die str30145 heet.
        '''</summary>
        Friend ReadOnly Property str30145() As String
            Get
                Return ResourceManager.GetString("str30145", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Zoekt een gelokaliseerde tekenreeks die str30146 heet.
        '''</summary>
        Friend ReadOnly Property str30146() As String
            Get
                Return ResourceManager.GetString("str30146", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Zoekt een gelokaliseerde tekenreeks die str30147 heet.
        '''</summary>
        Friend ReadOnly Property str30147() As String
            Get
                Return ResourceManager.GetString("str30147", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Zoekt een gelokaliseerde tekenreeks die str30148 heet.
        '''</summary>
        Friend ReadOnly Property str30148() As String
            Get
                Return ResourceManager.GetString("str30148", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Zoekt een gelokaliseerde tekenreeks die str30149 heet.
        '''</summary>
        Friend ReadOnly Property str30149() As String
            Get
                Return ResourceManager.GetString("str30149", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Zoekt een gelokaliseerde tekenreeks die str30150 heet.
        '''</summary>
        Friend ReadOnly Property str30150() As String
            Get
                Return ResourceManager.GetString("str30150", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Zoekt een gelokaliseerde tekenreeks die str30151 heet.
        '''</summary>
        Friend ReadOnly Property str30151() As String
            Get
                Return ResourceManager.GetString("str30151", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Zoekt een gelokaliseerde tekenreeks die str30152 heet.
        '''</summary>
        Friend ReadOnly Property str30152() As String
            Get
                Return ResourceManager.GetString("str30152", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Zoekt een gelokaliseerde tekenreeks die str30153 heet.
        '''</summary>
        Friend ReadOnly Property str30153() As String
            Get
                Return ResourceManager.GetString("str30153", resourceCulture)
            End Get
        End Property
    End Module
End Namespace
