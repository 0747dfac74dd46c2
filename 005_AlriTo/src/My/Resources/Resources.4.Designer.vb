Option Strict On
Option Explicit On

Namespace My.Resources

    Partial Friend Module Resources

        Friend ReadOnly Property str20186() As String
            Get
                Return ResourceManager.GetString("str20186", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str20187() As String
            Get
                Return ResourceManager.GetString("str20187", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str20188() As String
            Get
                Return ResourceManager.GetString("str20188", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str20189() As String
            Get
                Return ResourceManager.GetString("str20189", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str2019() As String
            Get
                Return ResourceManager.GetString("str2019", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str20190() As String
            Get
                Return ResourceManager.GetString("str20190", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str20191() As String
            Get
                Return ResourceManager.GetString("str20191", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str20192() As String
            Get
                Return ResourceManager.GetString("str20192", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str20193() As String
            Get
                Return ResourceManager.GetString("str20193", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str20194() As String
            Get
                Return ResourceManager.GetString("str20194", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str20195() As String
            Get
                Return ResourceManager.GetString("str20195", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str20196() As String
            Get
                Return ResourceManager.GetString("str20196", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str20197() As String
            Get
                Return ResourceManager.GetString("str20197", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str20198() As String
            Get
                Return ResourceManager.GetString("str20198", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str20199() As String
            Get
                Return ResourceManager.GetString("str20199", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str202() As String
            Get
                Return ResourceManager.GetString("str202", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str2020() As String
            Get
                Return ResourceManager.GetString("str2020", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str20200() As String
            Get
                Return ResourceManager.GetString("str20200", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str20201() As String
            Get
                Return ResourceManager.GetString("str20201", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str20202() As String
            Get
                Return ResourceManager.GetString("str20202", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str20203() As String
            Get
                Return ResourceManager.GetString("str20203", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str20204() As String
            Get
                Return ResourceManager.GetString("str20204", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str20205() As String
            Get
                Return ResourceManager.GetString("str20205", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str20206() As String
            Get
                Return ResourceManager.GetString("str20206", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str20207() As String
            Get
                Return ResourceManager.GetString("str20207", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str20208() As String
            Get
                Return ResourceManager.GetString("str20208", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str20209() As String
            Get
                Return ResourceManager.GetString("str20209", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str2021() As String
            Get
                Return ResourceManager.GetString("str2021", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str20210() As String
            Get
                Return ResourceManager.GetString("str20210", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str20211() As String
            Get
                Return ResourceManager.GetString("str20211", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str20212() As String
            Get
                Return ResourceManager.GetString("str20212", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str20213() As String
            Get
                Return ResourceManager.GetString("str20213", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str20214() As String
            Get
                Return ResourceManager.GetString("str20214", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str20215() As String
            Get
                Return ResourceManager.GetString("str20215", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str20216() As String
            Get
                Return ResourceManager.GetString("str20216", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str20217() As String
            Get
                Return ResourceManager.GetString("str20217", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str20218() As String
            Get
                Return ResourceManager.GetString("str20218", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str20219() As String
            Get
                Return ResourceManager.GetString("str20219", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str2022() As String
            Get
                Return ResourceManager.GetString("str2022", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str20220() As String
            Get
                Return ResourceManager.GetString("str20220", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str20221() As String
            Get
                Return ResourceManager.GetString("str20221", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str20222() As String
            Get
                Return ResourceManager.GetString("str20222", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str20223() As String
            Get
                Return ResourceManager.GetString("str20223", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str20224() As String
            Get
                Return ResourceManager.GetString("str20224", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str20225() As String
            Get
                Return ResourceManager.GetString("str20225", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str20226() As String
            Get
                Return ResourceManager.GetString("str20226", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str20227() As String
            Get
                Return ResourceManager.GetString("str20227", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str20228() As String
            Get
                Return ResourceManager.GetString("str20228", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str20229() As String
            Get
                Return ResourceManager.GetString("str20229", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str2023() As String
            Get
                Return ResourceManager.GetString("str2023", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str20230() As String
            Get
                Return ResourceManager.GetString("str20230", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str20231() As String
            Get
                Return ResourceManager.GetString("str20231", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str20232() As String
            Get
                Return ResourceManager.GetString("str20232", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str2024() As String
            Get
                Return ResourceManager.GetString("str2024", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str2025() As String
            Get
                Return ResourceManager.GetString("str2025", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str2026() As String
            Get
                Return ResourceManager.GetString("str2026", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str2027() As String
            Get
                Return ResourceManager.GetString("str2027", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str2028() As String
            Get
                Return ResourceManager.GetString("str2028", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str2029() As String
            Get
                Return ResourceManager.GetString("str2029", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str203() As String
            Get
                Return ResourceManager.GetString("str203", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str2030() As String
            Get
                Return ResourceManager.GetString("str2030", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str2031() As String
            Get
                Return ResourceManager.GetString("str2031", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str2032() As String
            Get
                Return ResourceManager.GetString("str2032", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str2033() As String
            Get
                Return ResourceManager.GetString("str2033", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str2034() As String
            Get
                Return ResourceManager.GetString("str2034", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str2035() As String
            Get
                Return ResourceManager.GetString("str2035", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str2036() As String
            Get
                Return ResourceManager.GetString("str2036", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str2037() As String
            Get
                Return ResourceManager.GetString("str2037", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str2038() As String
            Get
                Return ResourceManager.GetString("str2038", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str2039() As String
            Get
                Return ResourceManager.GetString("str2039", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str204() As String
            Get
                Return ResourceManager.GetString("str204", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str2040() As String
            Get
                Return ResourceManager.GetString("str2040", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str2041() As String
            Get
                Return ResourceManager.GetString("str2041", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str2042() As String
            Get
                Return ResourceManager.GetString("str2042", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str2043() As String
            Get
                Return ResourceManager.GetString("str2043", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str2044() As String
            Get
                Return ResourceManager.GetString("str2044", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str2045() As String
            Get
                Return ResourceManager.GetString("str2045", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str2046() As String
            Get
                Return ResourceManager.GetString("str2046", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str2047() As String
            Get
                Return ResourceManager.GetString("str2047", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str2048() As String
            Get
                Return ResourceManager.GetString("str2048", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str2049() As String
            Get
                Return ResourceManager.GetString("str2049", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str205() As String
            Get
                Return ResourceManager.GetString("str205", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str2050() As String
            Get
                Return ResourceManager.GetString("str2050", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str2051() As String
            Get
                Return ResourceManager.GetString("str2051", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str2052() As String
            Get
                Return ResourceManager.GetString("str2052", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str2053() As String
            Get
                Return ResourceManager.GetString("str2053", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str2054() As String
            Get
                Return ResourceManager.GetString("str2054", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str2055() As String
            Get
                Return ResourceManager.GetString("str2055", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str2056() As String
            Get
                Return ResourceManager.GetString("str2056", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str2057() As String
            Get
                Return ResourceManager.GetString("str2057", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str2058() As String
            Get
                Return ResourceManager.GetString("str2058", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str2059() As String
            Get
                Return ResourceManager.GetString("str2059", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str206() As String
            Get
                Return ResourceManager.GetString("str206", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str2060() As String
            Get
                Return ResourceManager.GetString("str2060", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str2061() As String
            Get
                Return ResourceManager.GetString("str2061", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str2062() As String
            Get
                Return ResourceManager.GetString("str2062", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str2063() As String
            Get
                Return ResourceManager.GetString("str2063", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str2064() As String
            Get
                Return ResourceManager.GetString("str2064", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str2065() As String
            Get
                Return ResourceManager.GetString("str2065", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str2066() As String
            Get
                Return ResourceManager.GetString("str2066", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str2067() As String
            Get
                Return ResourceManager.GetString("str2067", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str2068() As String
            Get
                Return ResourceManager.GetString("str2068", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str2069() As String
            Get
                Return ResourceManager.GetString("str2069", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str207() As String
            Get
                Return ResourceManager.GetString("str207", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str2070() As String
            Get
                Return ResourceManager.GetString("str2070", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str2071() As String
            Get
                Return ResourceManager.GetString("str2071", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str2072() As String
            Get
                Return ResourceManager.GetString("str2072", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str2073() As String
            Get
                Return ResourceManager.GetString("str2073", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str2074() As String
            Get
                Return ResourceManager.GetString("str2074", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str2075() As String
            Get
                Return ResourceManager.GetString("str2075", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str2076() As String
            Get
                Return ResourceManager.GetString("str2076", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str2077() As String
            Get
                Return ResourceManager.GetString("str2077", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str2078() As String
            Get
                Return ResourceManager.GetString("str2078", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str2079() As String
            Get
                Return ResourceManager.GetString("str2079", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str208() As String
            Get
                Return ResourceManager.GetString("str208", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str2080() As String
            Get
                Return ResourceManager.GetString("str2080", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str2081() As String
            Get
                Return ResourceManager.GetString("str2081", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str2082() As String
            Get
                Return ResourceManager.GetString("str2082", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str2083() As String
            Get
                Return ResourceManager.GetString("str2083", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str2084() As String
            Get
                Return ResourceManager.GetString("str2084", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str2085() As String
            Get
                Return ResourceManager.GetString("str2085", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str2086() As String
            Get
                Return ResourceManager.GetString("str2086", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str2087() As String
            Get
                Return ResourceManager.GetString("str2087", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str2088() As String
            Get
                Return ResourceManager.GetString("str2088", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str2089() As String
            Get
                Return ResourceManager.GetString("str2089", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str209() As String
            Get
                Return ResourceManager.GetString("str209", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str2090() As String
            Get
                Return ResourceManager.GetString("str2090", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str2091() As String
            Get
                Return ResourceManager.GetString("str2091", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str2092() As String
            Get
                Return ResourceManager.GetString("str2092", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str2093() As String
            Get
                Return ResourceManager.GetString("str2093", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str2094() As String
            Get
                Return ResourceManager.GetString("str2094", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str2095() As String
            Get
                Return ResourceManager.GetString("str2095", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str2096() As String
            Get
                Return ResourceManager.GetString("str2096", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str2097() As String
            Get
                Return ResourceManager.GetString("str2097", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str2098() As String
            Get
                Return ResourceManager.GetString("str2098", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str2099() As String
            Get
                Return ResourceManager.GetString("str2099", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str21() As String
            Get
                Return ResourceManager.GetString("str21", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str210() As String
            Get
                Return ResourceManager.GetString("str210", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str2100() As String
            Get
                Return ResourceManager.GetString("str2100", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str21001() As String
            Get
                Return ResourceManager.GetString("str21001", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str21002() As String
            Get
                Return ResourceManager.GetString("str21002", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str21003() As String
            Get
                Return ResourceManager.GetString("str21003", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str21004() As String
            Get
                Return ResourceManager.GetString("str21004", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str21005() As String
            Get
                Return ResourceManager.GetString("str21005", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str21006() As String
            Get
                Return ResourceManager.GetString("str21006", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str21007() As String
            Get
                Return ResourceManager.GetString("str21007", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str21008() As String
            Get
                Return ResourceManager.GetString("str21008", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str21009() As String
            Get
                Return ResourceManager.GetString("str21009", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str21010() As String
            Get
                Return ResourceManager.GetString("str21010", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str21011() As String
            Get
                Return ResourceManager.GetString("str21011", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str21012() As String
            Get
                Return ResourceManager.GetString("str21012", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str21013() As String
            Get
                Return ResourceManager.GetString("str21013", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str21014() As String
            Get
                Return ResourceManager.GetString("str21014", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str21015() As String
            Get
                Return ResourceManager.GetString("str21015", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str21016() As String
            Get
                Return ResourceManager.GetString("str21016", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str21017() As String
            Get
                Return ResourceManager.GetString("str21017", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str21018() As String
            Get
                Return ResourceManager.GetString("str21018", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str21019() As String
            Get
                Return ResourceManager.GetString("str21019", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str21020() As String
            Get
                Return ResourceManager.GetString("str21020", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str21021() As String
            Get
                Return ResourceManager.GetString("str21021", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str21022() As String
            Get
                Return ResourceManager.GetString("str21022", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str21023() As String
            Get
                Return ResourceManager.GetString("str21023", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str21024() As String
            Get
                Return ResourceManager.GetString("str21024", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str21025() As String
            Get
                Return ResourceManager.GetString("str21025", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str21026() As String
            Get
                Return ResourceManager.GetString("str21026", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str21027() As String
            Get
                Return ResourceManager.GetString("str21027", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str21028() As String
            Get
                Return ResourceManager.GetString("str21028", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str21029() As String
            Get
                Return ResourceManager.GetString("str21029", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str21030() As String
            Get
                Return ResourceManager.GetString("str21030", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str21031() As String
            Get
                Return ResourceManager.GetString("str21031", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str21032() As String
            Get
                Return ResourceManager.GetString("str21032", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str21033() As String
            Get
                Return ResourceManager.GetString("str21033", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str21034() As String
            Get
                Return ResourceManager.GetString("str21034", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str21035() As String
            Get
                Return ResourceManager.GetString("str21035", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str21036() As String
            Get
                Return ResourceManager.GetString("str21036", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str21037() As String
            Get
                Return ResourceManager.GetString("str21037", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str21038() As String
            Get
                Return ResourceManager.GetString("str21038", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str21039() As String
            Get
                Return ResourceManager.GetString("str21039", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str21040() As String
            Get
                Return ResourceManager.GetString("str21040", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str21041() As String
            Get
                Return ResourceManager.GetString("str21041", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str21042() As String
            Get
                Return ResourceManager.GetString("str21042", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str21043() As String
            Get
                Return ResourceManager.GetString("str21043", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str21044() As String
            Get
                Return ResourceManager.GetString("str21044", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str21045() As String
            Get
                Return ResourceManager.GetString("str21045", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str21046() As String
            Get
                Return ResourceManager.GetString("str21046", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str21047() As String
            Get
                Return ResourceManager.GetString("str21047", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str21048() As String
            Get
                Return ResourceManager.GetString("str21048", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str21049() As String
            Get
                Return ResourceManager.GetString("str21049", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str21050() As String
            Get
                Return ResourceManager.GetString("str21050", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str211() As String
            Get
                Return ResourceManager.GetString("str211", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str212() As String
            Get
                Return ResourceManager.GetString("str212", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str213() As String
            Get
                Return ResourceManager.GetString("str213", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str214() As String
            Get
                Return ResourceManager.GetString("str214", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str215() As String
            Get
                Return ResourceManager.GetString("str215", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str216() As String
            Get
                Return ResourceManager.GetString("str216", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str217() As String
            Get
                Return ResourceManager.GetString("str217", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str218() As String
            Get
                Return ResourceManager.GetString("str218", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str219() As String
            Get
                Return ResourceManager.GetString("str219", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str22() As String
            Get
                Return ResourceManager.GetString("str22", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str220() As String
            Get
                Return ResourceManager.GetString("str220", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str22001() As String
            Get
                Return ResourceManager.GetString("str22001", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str22002() As String
            Get
                Return ResourceManager.GetString("str22002", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str22003() As String
            Get
                Return ResourceManager.GetString("str22003", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str22004() As String
            Get
                Return ResourceManager.GetString("str22004", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str22005() As String
            Get
                Return ResourceManager.GetString("str22005", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str22006() As String
            Get
                Return ResourceManager.GetString("str22006", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str22007() As String
            Get
                Return ResourceManager.GetString("str22007", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str22008() As String
            Get
                Return ResourceManager.GetString("str22008", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str22009() As String
            Get
                Return ResourceManager.GetString("str22009", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str2201() As String
            Get
                Return ResourceManager.GetString("str2201", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str22010() As String
            Get
                Return ResourceManager.GetString("str22010", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str22011() As String
            Get
                Return ResourceManager.GetString("str22011", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str22012() As String
            Get
                Return ResourceManager.GetString("str22012", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str22013() As String
            Get
                Return ResourceManager.GetString("str22013", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str22014() As String
            Get
                Return ResourceManager.GetString("str22014", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str22015() As String
            Get
                Return ResourceManager.GetString("str22015", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str22016() As String
            Get
                Return ResourceManager.GetString("str22016", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str22017() As String
            Get
                Return ResourceManager.GetString("str22017", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str22018() As String
            Get
                Return ResourceManager.GetString("str22018", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str22019() As String
            Get
                Return ResourceManager.GetString("str22019", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str22020() As String
            Get
                Return ResourceManager.GetString("str22020", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str22021() As String
            Get
                Return ResourceManager.GetString("str22021", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str22022() As String
            Get
                Return ResourceManager.GetString("str22022", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str22023() As String
            Get
                Return ResourceManager.GetString("str22023", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str22024() As String
            Get
                Return ResourceManager.GetString("str22024", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str22025() As String
            Get
                Return ResourceManager.GetString("str22025", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str22026() As String
            Get
                Return ResourceManager.GetString("str22026", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str22027() As String
            Get
                Return ResourceManager.GetString("str22027", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str22028() As String
            Get
                Return ResourceManager.GetString("str22028", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str22029() As String
            Get
                Return ResourceManager.GetString("str22029", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str22030() As String
            Get
                Return ResourceManager.GetString("str22030", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str22031() As String
            Get
                Return ResourceManager.GetString("str22031", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str22032() As String
            Get
                Return ResourceManager.GetString("str22032", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str22033() As String
            Get
                Return ResourceManager.GetString("str22033", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str22034() As String
            Get
                Return ResourceManager.GetString("str22034", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str22035() As String
            Get
                Return ResourceManager.GetString("str22035", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str22036() As String
            Get
                Return ResourceManager.GetString("str22036", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str22037() As String
            Get
                Return ResourceManager.GetString("str22037", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str22038() As String
            Get
                Return ResourceManager.GetString("str22038", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str22039() As String
            Get
                Return ResourceManager.GetString("str22039", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str22040() As String
            Get
                Return ResourceManager.GetString("str22040", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str22041() As String
            Get
                Return ResourceManager.GetString("str22041", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str22042() As String
            Get
                Return ResourceManager.GetString("str22042", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str22043() As String
            Get
                Return ResourceManager.GetString("str22043", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str22044() As String
            Get
                Return ResourceManager.GetString("str22044", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str22045() As String
            Get
                Return ResourceManager.GetString("str22045", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str22046() As String
            Get
                Return ResourceManager.GetString("str22046", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str22047() As String
            Get
                Return ResourceManager.GetString("str22047", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str22048() As String
            Get
                Return ResourceManager.GetString("str22048", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str22049() As String
            Get
                Return ResourceManager.GetString("str22049", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str22050() As String
            Get
                Return ResourceManager.GetString("str22050", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str22051() As String
            Get
                Return ResourceManager.GetString("str22051", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str22052() As String
            Get
                Return ResourceManager.GetString("str22052", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str22053() As String
            Get
                Return ResourceManager.GetString("str22053", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str22054() As String
            Get
                Return ResourceManager.GetString("str22054", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str22055() As String
            Get
                Return ResourceManager.GetString("str22055", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str22056() As String
            Get
                Return ResourceManager.GetString("str22056", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str22057() As String
            Get
                Return ResourceManager.GetString("str22057", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str22058() As String
            Get
                Return ResourceManager.GetString("str22058", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str22059() As String
            Get
                Return ResourceManager.GetString("str22059", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str22060() As String
            Get
                Return ResourceManager.GetString("str22060", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str22061() As String
            Get
                Return ResourceManager.GetString("str22061", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str22062() As String
            Get
                Return ResourceManager.GetString("str22062", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str22063() As String
            Get
                Return ResourceManager.GetString("str22063", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str22064() As String
            Get
                Return ResourceManager.GetString("str22064", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str22065() As String
            Get
                Return ResourceManager.GetString("str22065", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str22066() As String
            Get
                Return ResourceManager.GetString("str22066", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str22067() As String
            Get
                Return ResourceManager.GetString("str22067", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str22068() As String
            Get
                Return ResourceManager.GetString("str22068", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str22069() As String
            Get
                Return ResourceManager.GetString("str22069", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str22070() As String
            Get
                Return ResourceManager.GetString("str22070", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str22071() As String
            Get
                Return ResourceManager.GetString("str22071", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str22072() As String
            Get
                Return ResourceManager.GetString("str22072", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str22073() As String
            Get
                Return ResourceManager.GetString("str22073", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str22074() As String
            Get
                Return ResourceManager.GetString("str22074", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str22075() As String
            Get
                Return ResourceManager.GetString("str22075", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str22076() As String
            Get
                Return ResourceManager.GetString("str22076", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str22077() As String
            Get
                Return ResourceManager.GetString("str22077", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str22078() As String
            Get
                Return ResourceManager.GetString("str22078", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str22079() As String
            Get
                Return ResourceManager.GetString("str22079", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str22080() As String
            Get
                Return ResourceManager.GetString("str22080", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str22081() As String
            Get
                Return ResourceManager.GetString("str22081", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str22082() As String
            Get
                Return ResourceManager.GetString("str22082", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str22083() As String
            Get
                Return ResourceManager.GetString("str22083", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str22084() As String
            Get
                Return ResourceManager.GetString("str22084", resourceCulture)
            End Get
        End Property
    End Module
End Namespace
