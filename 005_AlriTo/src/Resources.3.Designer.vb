Partial Friend Class Resources

    Friend Shared ReadOnly Property str14041() As String
        Get
            Return ResourceManager.GetString("str14041", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str14042() As String
        Get
            Return ResourceManager.GetString("str14042", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str14043() As String
        Get
            Return ResourceManager.GetString("str14043", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str14044() As String
        Get
            Return ResourceManager.GetString("str14044", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str14045() As String
        Get
            Return ResourceManager.GetString("str14045", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str14046() As String
        Get
            Return ResourceManager.GetString("str14046", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str14047() As String
        Get
            Return ResourceManager.GetString("str14047", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str14048() As String
        Get
            Return ResourceManager.GetString("str14048", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str14049() As String
        Get
            Return ResourceManager.GetString("str14049", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str14050() As String
        Get
            Return ResourceManager.GetString("str14050", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str14051() As String
        Get
            Return ResourceManager.GetString("str14051", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str14052() As String
        Get
            Return ResourceManager.GetString("str14052", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str14053() As String
        Get
            Return ResourceManager.GetString("str14053", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str14054() As String
        Get
            Return ResourceManager.GetString("str14054", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str14055() As String
        Get
            Return ResourceManager.GetString("str14055", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str14056() As String
        Get
            Return ResourceManager.GetString("str14056", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str14057() As String
        Get
            Return ResourceManager.GetString("str14057", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str14058() As String
        Get
            Return ResourceManager.GetString("str14058", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str14059() As String
        Get
            Return ResourceManager.GetString("str14059", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str14060() As String
        Get
            Return ResourceManager.GetString("str14060", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str141() As String
        Get
            Return ResourceManager.GetString("str141", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str142() As String
        Get
            Return ResourceManager.GetString("str142", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str143() As String
        Get
            Return ResourceManager.GetString("str143", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str144() As String
        Get
            Return ResourceManager.GetString("str144", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str145() As String
        Get
            Return ResourceManager.GetString("str145", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str146() As String
        Get
            Return ResourceManager.GetString("str146", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str147() As String
        Get
            Return ResourceManager.GetString("str147", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str148() As String
        Get
            Return ResourceManager.GetString("str148", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str149() As String
        Get
            Return ResourceManager.GetString("str149", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str15() As String
        Get
            Return ResourceManager.GetString("str15", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str150() As String
        Get
            Return ResourceManager.GetString("str150", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str15001() As String
        Get
            Return ResourceManager.GetString("str15001", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str15002() As String
        Get
            Return ResourceManager.GetString("str15002", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str15003() As String
        Get
            Return ResourceManager.GetString("str15003", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str15004() As String
        Get
            Return ResourceManager.GetString("str15004", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str15005() As String
        Get
            Return ResourceManager.GetString("str15005", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str15006() As String
        Get
            Return ResourceManager.GetString("str15006", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str15007() As String
        Get
            Return ResourceManager.GetString("str15007", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str15008() As String
        Get
            Return ResourceManager.GetString("str15008", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str15009() As String
        Get
            Return ResourceManager.GetString("str15009", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str15010() As String
        Get
            Return ResourceManager.GetString("str15010", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str15011() As String
        Get
            Return ResourceManager.GetString("str15011", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str15012() As String
        Get
            Return ResourceManager.GetString("str15012", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str15013() As String
        Get
            Return ResourceManager.GetString("str15013", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str15014() As String
        Get
            Return ResourceManager.GetString("str15014", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str15015() As String
        Get
            Return ResourceManager.GetString("str15015", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str15016() As String
        Get
            Return ResourceManager.GetString("str15016", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str15017() As String
        Get
            Return ResourceManager.GetString("str15017", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str15018() As String
        Get
            Return ResourceManager.GetString("str15018", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str15019() As String
        Get
            Return ResourceManager.GetString("str15019", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str15020() As String
        Get
            Return ResourceManager.GetString("str15020", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str15021() As String
        Get
            Return ResourceManager.GetString("str15021", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str15022() As String
        Get
            Return ResourceManager.GetString("str15022", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str15023() As String
        Get
            Return ResourceManager.GetString("str15023", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str15024() As String
        Get
            Return ResourceManager.GetString("str15024", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str15025() As String
        Get
            Return ResourceManager.GetString("str15025", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str15026() As String
        Get
            Return ResourceManager.GetString("str15026", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str15027() As String
        Get
            Return ResourceManager.GetString("str15027", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str15028() As String
        Get
            Return ResourceManager.GetString("str15028", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str15029() As String
        Get
            Return ResourceManager.GetString("str15029", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str15030() As String
        Get
            Return ResourceManager.GetString("str15030", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str15031() As String
        Get
            Return ResourceManager.GetString("str15031", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str15032() As String
        Get
            Return ResourceManager.GetString("str15032", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str15033() As String
        Get
            Return ResourceManager.GetString("str15033", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str15034() As String
        Get
            Return ResourceManager.GetString("str15034", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str15035() As String
        Get
            Return ResourceManager.GetString("str15035", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str15036() As String
        Get
            Return ResourceManager.GetString("str15036", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str15037() As String
        Get
            Return ResourceManager.GetString("str15037", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str15038() As String
        Get
            Return ResourceManager.GetString("str15038", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str15039() As String
        Get
            Return ResourceManager.GetString("str15039", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str15040() As String
        Get
            Return ResourceManager.GetString("str15040", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str15041() As String
        Get
            Return ResourceManager.GetString("str15041", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str15042() As String
        Get
            Return ResourceManager.GetString("str15042", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str15043() As String
        Get
            Return ResourceManager.GetString("str15043", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str15044() As String
        Get
            Return ResourceManager.GetString("str15044", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str15045() As String
        Get
            Return ResourceManager.GetString("str15045", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str15046() As String
        Get
            Return ResourceManager.GetString("str15046", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str15047() As String
        Get
            Return ResourceManager.GetString("str15047", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str15048() As String
        Get
            Return ResourceManager.GetString("str15048", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str15049() As String
        Get
            Return ResourceManager.GetString("str15049", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str15050() As String
        Get
            Return ResourceManager.GetString("str15050", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str15051() As String
        Get
            Return ResourceManager.GetString("str15051", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str15052() As String
        Get
            Return ResourceManager.GetString("str15052", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str151() As String
        Get
            Return ResourceManager.GetString("str151", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str152() As String
        Get
            Return ResourceManager.GetString("str152", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str153() As String
        Get
            Return ResourceManager.GetString("str153", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str154() As String
        Get
            Return ResourceManager.GetString("str154", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str155() As String
        Get
            Return ResourceManager.GetString("str155", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str156() As String
        Get
            Return ResourceManager.GetString("str156", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str157() As String
        Get
            Return ResourceManager.GetString("str157", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str158() As String
        Get
            Return ResourceManager.GetString("str158", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str159() As String
        Get
            Return ResourceManager.GetString("str159", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str16() As String
        Get
            Return ResourceManager.GetString("str16", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str160() As String
        Get
            Return ResourceManager.GetString("str160", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str161() As String
        Get
            Return ResourceManager.GetString("str161", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str162() As String
        Get
            Return ResourceManager.GetString("str162", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str163() As String
        Get
            Return ResourceManager.GetString("str163", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str164() As String
        Get
            Return ResourceManager.GetString("str164", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str165() As String
        Get
            Return ResourceManager.GetString("str165", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str166() As String
        Get
            Return ResourceManager.GetString("str166", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str167() As String
        Get
            Return ResourceManager.GetString("str167", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str168() As String
        Get
            Return ResourceManager.GetString("str168", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str169() As String
        Get
            Return ResourceManager.GetString("str169", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str17() As String
        Get
            Return ResourceManager.GetString("str17", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str170() As String
        Get
            Return ResourceManager.GetString("str170", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str171() As String
        Get
            Return ResourceManager.GetString("str171", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str172() As String
        Get
            Return ResourceManager.GetString("str172", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str173() As String
        Get
            Return ResourceManager.GetString("str173", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str174() As String
        Get
            Return ResourceManager.GetString("str174", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str175() As String
        Get
            Return ResourceManager.GetString("str175", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str176() As String
        Get
            Return ResourceManager.GetString("str176", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str177() As String
        Get
            Return ResourceManager.GetString("str177", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str178() As String
        Get
            Return ResourceManager.GetString("str178", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str179() As String
        Get
            Return ResourceManager.GetString("str179", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str18() As String
        Get
            Return ResourceManager.GetString("str18", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str180() As String
        Get
            Return ResourceManager.GetString("str180", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str181() As String
        Get
            Return ResourceManager.GetString("str181", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str182() As String
        Get
            Return ResourceManager.GetString("str182", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str183() As String
        Get
            Return ResourceManager.GetString("str183", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str184() As String
        Get
            Return ResourceManager.GetString("str184", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str185() As String
        Get
            Return ResourceManager.GetString("str185", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str186() As String
        Get
            Return ResourceManager.GetString("str186", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str187() As String
        Get
            Return ResourceManager.GetString("str187", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str188() As String
        Get
            Return ResourceManager.GetString("str188", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str189() As String
        Get
            Return ResourceManager.GetString("str189", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str19() As String
        Get
            Return ResourceManager.GetString("str19", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str190() As String
        Get
            Return ResourceManager.GetString("str190", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str191() As String
        Get
            Return ResourceManager.GetString("str191", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str192() As String
        Get
            Return ResourceManager.GetString("str192", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str193() As String
        Get
            Return ResourceManager.GetString("str193", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str194() As String
        Get
            Return ResourceManager.GetString("str194", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str195() As String
        Get
            Return ResourceManager.GetString("str195", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str196() As String
        Get
            Return ResourceManager.GetString("str196", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str197() As String
        Get
            Return ResourceManager.GetString("str197", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str198() As String
        Get
            Return ResourceManager.GetString("str198", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str199() As String
        Get
            Return ResourceManager.GetString("str199", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str2() As String
        Get
            Return ResourceManager.GetString("str2", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str20() As String
        Get
            Return ResourceManager.GetString("str20", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str200() As String
        Get
            Return ResourceManager.GetString("str200", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str20001() As String
        Get
            Return ResourceManager.GetString("str20001", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str20002() As String
        Get
            Return ResourceManager.GetString("str20002", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str20003() As String
        Get
            Return ResourceManager.GetString("str20003", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str20004() As String
        Get
            Return ResourceManager.GetString("str20004", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str20005() As String
        Get
            Return ResourceManager.GetString("str20005", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str20006() As String
        Get
            Return ResourceManager.GetString("str20006", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str20007() As String
        Get
            Return ResourceManager.GetString("str20007", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str20008() As String
        Get
            Return ResourceManager.GetString("str20008", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str20009() As String
        Get
            Return ResourceManager.GetString("str20009", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str2001() As String
        Get
            Return ResourceManager.GetString("str2001", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str20010() As String
        Get
            Return ResourceManager.GetString("str20010", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str20011() As String
        Get
            Return ResourceManager.GetString("str20011", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str20012() As String
        Get
            Return ResourceManager.GetString("str20012", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str20013() As String
        Get
            Return ResourceManager.GetString("str20013", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str20014() As String
        Get
            Return ResourceManager.GetString("str20014", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str20015() As String
        Get
            Return ResourceManager.GetString("str20015", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str20016() As String
        Get
            Return ResourceManager.GetString("str20016", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str20017() As String
        Get
            Return ResourceManager.GetString("str20017", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str20018() As String
        Get
            Return ResourceManager.GetString("str20018", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str20019() As String
        Get
            Return ResourceManager.GetString("str20019", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str2002() As String
        Get
            Return ResourceManager.GetString("str2002", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str20020() As String
        Get
            Return ResourceManager.GetString("str20020", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str20021() As String
        Get
            Return ResourceManager.GetString("str20021", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str20022() As String
        Get
            Return ResourceManager.GetString("str20022", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str20023() As String
        Get
            Return ResourceManager.GetString("str20023", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str20024() As String
        Get
            Return ResourceManager.GetString("str20024", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str20025() As String
        Get
            Return ResourceManager.GetString("str20025", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str20026() As String
        Get
            Return ResourceManager.GetString("str20026", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str20027() As String
        Get
            Return ResourceManager.GetString("str20027", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str20028() As String
        Get
            Return ResourceManager.GetString("str20028", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str20029() As String
        Get
            Return ResourceManager.GetString("str20029", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str2003() As String
        Get
            Return ResourceManager.GetString("str2003", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str20030() As String
        Get
            Return ResourceManager.GetString("str20030", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str20031() As String
        Get
            Return ResourceManager.GetString("str20031", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str20032() As String
        Get
            Return ResourceManager.GetString("str20032", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str20033() As String
        Get
            Return ResourceManager.GetString("str20033", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str20034() As String
        Get
            Return ResourceManager.GetString("str20034", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str20035() As String
        Get
            Return ResourceManager.GetString("str20035", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str20036() As String
        Get
            Return ResourceManager.GetString("str20036", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str20037() As String
        Get
            Return ResourceManager.GetString("str20037", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str20038() As String
        Get
            Return ResourceManager.GetString("str20038", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str20039() As String
        Get
            Return ResourceManager.GetString("str20039", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str2004() As String
        Get
            Return ResourceManager.GetString("str2004", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str20040() As String
        Get
            Return ResourceManager.GetString("str20040", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str20041() As String
        Get
            Return ResourceManager.GetString("str20041", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str20042() As String
        Get
            Return ResourceManager.GetString("str20042", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str20043() As String
        Get
            Return ResourceManager.GetString("str20043", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str20044() As String
        Get
            Return ResourceManager.GetString("str20044", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str20045() As String
        Get
            Return ResourceManager.GetString("str20045", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str20046() As String
        Get
            Return ResourceManager.GetString("str20046", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str20047() As String
        Get
            Return ResourceManager.GetString("str20047", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str20048() As String
        Get
            Return ResourceManager.GetString("str20048", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str20049() As String
        Get
            Return ResourceManager.GetString("str20049", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str2005() As String
        Get
            Return ResourceManager.GetString("str2005", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str20050() As String
        Get
            Return ResourceManager.GetString("str20050", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str20051() As String
        Get
            Return ResourceManager.GetString("str20051", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str20052() As String
        Get
            Return ResourceManager.GetString("str20052", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str20053() As String
        Get
            Return ResourceManager.GetString("str20053", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str20054() As String
        Get
            Return ResourceManager.GetString("str20054", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str20055() As String
        Get
            Return ResourceManager.GetString("str20055", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str20056() As String
        Get
            Return ResourceManager.GetString("str20056", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str20057() As String
        Get
            Return ResourceManager.GetString("str20057", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str20058() As String
        Get
            Return ResourceManager.GetString("str20058", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str20059() As String
        Get
            Return ResourceManager.GetString("str20059", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str2006() As String
        Get
            Return ResourceManager.GetString("str2006", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str20060() As String
        Get
            Return ResourceManager.GetString("str20060", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str20061() As String
        Get
            Return ResourceManager.GetString("str20061", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str20062() As String
        Get
            Return ResourceManager.GetString("str20062", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str20063() As String
        Get
            Return ResourceManager.GetString("str20063", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str20064() As String
        Get
            Return ResourceManager.GetString("str20064", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str20065() As String
        Get
            Return ResourceManager.GetString("str20065", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str20066() As String
        Get
            Return ResourceManager.GetString("str20066", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str20067() As String
        Get
            Return ResourceManager.GetString("str20067", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str20068() As String
        Get
            Return ResourceManager.GetString("str20068", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str20069() As String
        Get
            Return ResourceManager.GetString("str20069", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str2007() As String
        Get
            Return ResourceManager.GetString("str2007", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str20070() As String
        Get
            Return ResourceManager.GetString("str20070", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str20071() As String
        Get
            Return ResourceManager.GetString("str20071", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str20072() As String
        Get
            Return ResourceManager.GetString("str20072", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str20073() As String
        Get
            Return ResourceManager.GetString("str20073", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str20074() As String
        Get
            Return ResourceManager.GetString("str20074", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str20075() As String
        Get
            Return ResourceManager.GetString("str20075", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str20076() As String
        Get
            Return ResourceManager.GetString("str20076", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str20077() As String
        Get
            Return ResourceManager.GetString("str20077", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str20078() As String
        Get
            Return ResourceManager.GetString("str20078", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str20079() As String
        Get
            Return ResourceManager.GetString("str20079", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str2008() As String
        Get
            Return ResourceManager.GetString("str2008", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str20080() As String
        Get
            Return ResourceManager.GetString("str20080", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str20081() As String
        Get
            Return ResourceManager.GetString("str20081", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str20082() As String
        Get
            Return ResourceManager.GetString("str20082", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str20083() As String
        Get
            Return ResourceManager.GetString("str20083", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str20084() As String
        Get
            Return ResourceManager.GetString("str20084", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str20085() As String
        Get
            Return ResourceManager.GetString("str20085", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str20086() As String
        Get
            Return ResourceManager.GetString("str20086", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str20087() As String
        Get
            Return ResourceManager.GetString("str20087", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str20088() As String
        Get
            Return ResourceManager.GetString("str20088", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str20089() As String
        Get
            Return ResourceManager.GetString("str20089", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str2009() As String
        Get
            Return ResourceManager.GetString("str2009", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str20090() As String
        Get
            Return ResourceManager.GetString("str20090", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str20091() As String
        Get
            Return ResourceManager.GetString("str20091", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str20092() As String
        Get
            Return ResourceManager.GetString("str20092", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str20093() As String
        Get
            Return ResourceManager.GetString("str20093", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str20094() As String
        Get
            Return ResourceManager.GetString("str20094", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str20095() As String
        Get
            Return ResourceManager.GetString("str20095", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str20096() As String
        Get
            Return ResourceManager.GetString("str20096", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str20097() As String
        Get
            Return ResourceManager.GetString("str20097", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str20098() As String
        Get
            Return ResourceManager.GetString("str20098", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str20099() As String
        Get
            Return ResourceManager.GetString("str20099", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str201() As String
        Get
            Return ResourceManager.GetString("str201", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str2010() As String
        Get
            Return ResourceManager.GetString("str2010", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str20100() As String
        Get
            Return ResourceManager.GetString("str20100", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str20101() As String
        Get
            Return ResourceManager.GetString("str20101", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str20102() As String
        Get
            Return ResourceManager.GetString("str20102", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str20103() As String
        Get
            Return ResourceManager.GetString("str20103", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str20104() As String
        Get
            Return ResourceManager.GetString("str20104", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str20105() As String
        Get
            Return ResourceManager.GetString("str20105", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str20106() As String
        Get
            Return ResourceManager.GetString("str20106", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str20107() As String
        Get
            Return ResourceManager.GetString("str20107", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str20108() As String
        Get
            Return ResourceManager.GetString("str20108", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str20109() As String
        Get
            Return ResourceManager.GetString("str20109", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str2011() As String
        Get
            Return ResourceManager.GetString("str2011", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str20110() As String
        Get
            Return ResourceManager.GetString("str20110", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str20111() As String
        Get
            Return ResourceManager.GetString("str20111", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str20112() As String
        Get
            Return ResourceManager.GetString("str20112", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str20113() As String
        Get
            Return ResourceManager.GetString("str20113", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str20114() As String
        Get
            Return ResourceManager.GetString("str20114", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str20115() As String
        Get
            Return ResourceManager.GetString("str20115", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str20116() As String
        Get
            Return ResourceManager.GetString("str20116", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str20117() As String
        Get
            Return ResourceManager.GetString("str20117", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str20118() As String
        Get
            Return ResourceManager.GetString("str20118", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str20119() As String
        Get
            Return ResourceManager.GetString("str20119", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str2012() As String
        Get
            Return ResourceManager.GetString("str2012", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str20120() As String
        Get
            Return ResourceManager.GetString("str20120", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str20121() As String
        Get
            Return ResourceManager.GetString("str20121", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str20122() As String
        Get
            Return ResourceManager.GetString("str20122", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str20123() As String
        Get
            Return ResourceManager.GetString("str20123", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str20124() As String
        Get
            Return ResourceManager.GetString("str20124", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str20125() As String
        Get
            Return ResourceManager.GetString("str20125", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str20126() As String
        Get
            Return ResourceManager.GetString("str20126", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str20127() As String
        Get
            Return ResourceManager.GetString("str20127", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str20128() As String
        Get
            Return ResourceManager.GetString("str20128", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str20129() As String
        Get
            Return ResourceManager.GetString("str20129", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str2013() As String
        Get
            Return ResourceManager.GetString("str2013", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str20130() As String
        Get
            Return ResourceManager.GetString("str20130", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str20131() As String
        Get
            Return ResourceManager.GetString("str20131", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str20132() As String
        Get
            Return ResourceManager.GetString("str20132", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str20133() As String
        Get
            Return ResourceManager.GetString("str20133", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str20134() As String
        Get
            Return ResourceManager.GetString("str20134", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str20135() As String
        Get
            Return ResourceManager.GetString("str20135", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str20136() As String
        Get
            Return ResourceManager.GetString("str20136", resourceCulture)
        End Get
    End Property
End Class
