Option Strict On
Option Explicit On


Namespace My.Resources

    Partial Friend Module Resources

        Friend ReadOnly Property str15011() As String
            Get
                Return ResourceManager.GetString("str15011", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property str15012() As String
            Get
                Return ResourceManager.GetString("str15012", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property str15013() As String
            Get
                Return ResourceManager.GetString("str15013", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property str15014() As String
            Get
                Return ResourceManager.GetString("str15014", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property str15015() As String
            Get
                Return ResourceManager.GetString("str15015", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property str15016() As String
            Get
                Return ResourceManager.GetString("str15016", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property str15017() As String
            Get
                Return ResourceManager.GetString("str15017", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property str15018() As String
            Get
                Return ResourceManager.GetString("str15018", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property str15019() As String
            Get
                Return ResourceManager.GetString("str15019", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property str15020() As String
            Get
                Return ResourceManager.GetString("str15020", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property str15021() As String
            Get
                Return ResourceManager.GetString("str15021", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property str15022() As String
            Get
                Return ResourceManager.GetString("str15022", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property str15023() As String
            Get
                Return ResourceManager.GetString("str15023", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property str15024() As String
            Get
                Return ResourceManager.GetString("str15024", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property str15025() As String
            Get
                Return ResourceManager.GetString("str15025", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property str15026() As String
            Get
                Return ResourceManager.GetString("str15026", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property str15027() As String
            Get
                Return ResourceManager.GetString("str15027", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property str15028() As String
            Get
                Return ResourceManager.GetString("str15028", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property str15029() As String
            Get
                Return ResourceManager.GetString("str15029", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property str15030() As String
            Get
                Return ResourceManager.GetString("str15030", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property str15031() As String
            Get
                Return ResourceManager.GetString("str15031", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property str15032() As String
            Get
                Return ResourceManager.GetString("str15032", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property str15033() As String
            Get
                Return ResourceManager.GetString("str15033", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property str15034() As String
            Get
                Return ResourceManager.GetString("str15034", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property str15035() As String
            Get
                Return ResourceManager.GetString("str15035", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property str15036() As String
            Get
                Return ResourceManager.GetString("str15036", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property str15037() As String
            Get
                Return ResourceManager.GetString("str15037", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property str151() As String
            Get
                Return ResourceManager.GetString("str151", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property str152() As String
            Get
                Return ResourceManager.GetString("str152", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property str153() As String
            Get
                Return ResourceManager.GetString("str153", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property str154() As String
            Get
                Return ResourceManager.GetString("str154", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property str155() As String
            Get
                Return ResourceManager.GetString("str155", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property str156() As String
            Get
                Return ResourceManager.GetString("str156", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property str157() As String
            Get
                Return ResourceManager.GetString("str157", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property str158() As String
            Get
                Return ResourceManager.GetString("str158", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property str159() As String
            Get
                Return ResourceManager.GetString("str159", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property str16() As String
            Get
                Return ResourceManager.GetString("str16", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property str160() As String
            Get
                Return ResourceManager.GetString("str160", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property str161() As String
            Get
                Return ResourceManager.GetString("str161", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property str162() As String
            Get
                Return ResourceManager.GetString("str162", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property str163() As String
            Get
                Return ResourceManager.GetString("str163", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property str164() As String
            Get
                Return ResourceManager.GetString("str164", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property str165() As String
            Get
                Return ResourceManager.GetString("str165", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property str166() As String
            Get
                Return ResourceManager.GetString("str166", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property str167() As String
            Get
                Return ResourceManager.GetString("str167", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property str168() As String
            Get
                Return ResourceManager.GetString("str168", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property str169() As String
            Get
                Return ResourceManager.GetString("str169", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property str17() As String
            Get
                Return ResourceManager.GetString("str17", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property str170() As String
            Get
                Return ResourceManager.GetString("str170", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property str171() As String
            Get
                Return ResourceManager.GetString("str171", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property str172() As String
            Get
                Return ResourceManager.GetString("str172", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property str173() As String
            Get
                Return ResourceManager.GetString("str173", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property str174() As String
            Get
                Return ResourceManager.GetString("str174", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property str175() As String
            Get
                Return ResourceManager.GetString("str175", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property str176() As String
            Get
                Return ResourceManager.GetString("str176", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property str177() As String
            Get
                Return ResourceManager.GetString("str177", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property str178() As String
            Get
                Return ResourceManager.GetString("str178", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property str179() As String
            Get
                Return ResourceManager.GetString("str179", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property str18() As String
            Get
                Return ResourceManager.GetString("str18", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property str180() As String
            Get
                Return ResourceManager.GetString("str180", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property str181() As String
            Get
                Return ResourceManager.GetString("str181", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property str182() As String
            Get
                Return ResourceManager.GetString("str182", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property str183() As String
            Get
                Return ResourceManager.GetString("str183", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property str184() As String
            Get
                Return ResourceManager.GetString("str184", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property str185() As String
            Get
                Return ResourceManager.GetString("str185", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property str186() As String
            Get
                Return ResourceManager.GetString("str186", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property str187() As String
            Get
                Return ResourceManager.GetString("str187", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property str188() As String
            Get
                Return ResourceManager.GetString("str188", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property str189() As String
            Get
                Return ResourceManager.GetString("str189", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property str19() As String
            Get
                Return ResourceManager.GetString("str19", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property str190() As String
            Get
                Return ResourceManager.GetString("str190", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property str191() As String
            Get
                Return ResourceManager.GetString("str191", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property str192() As String
            Get
                Return ResourceManager.GetString("str192", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property str193() As String
            Get
                Return ResourceManager.GetString("str193", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property str194() As String
            Get
                Return ResourceManager.GetString("str194", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property str195() As String
            Get
                Return ResourceManager.GetString("str195", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property str196() As String
            Get
                Return ResourceManager.GetString("str196", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property str197() As String
            Get
                Return ResourceManager.GetString("str197", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property str198() As String
            Get
                Return ResourceManager.GetString("str198", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property str199() As String
            Get
                Return ResourceManager.GetString("str199", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property str2() As String
            Get
                Return ResourceManager.GetString("str2", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property str20() As String
            Get
                Return ResourceManager.GetString("str20", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property str200() As String
            Get
                Return ResourceManager.GetString("str200", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property str20001() As String
            Get
                Return ResourceManager.GetString("str20001", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property str20002() As String
            Get
                Return ResourceManager.GetString("str20002", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property str20003() As String
            Get
                Return ResourceManager.GetString("str20003", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property str20004() As String
            Get
                Return ResourceManager.GetString("str20004", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property str20005() As String
            Get
                Return ResourceManager.GetString("str20005", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property str20006() As String
            Get
                Return ResourceManager.GetString("str20006", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property str20007() As String
            Get
                Return ResourceManager.GetString("str20007", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property str20008() As String
            Get
                Return ResourceManager.GetString("str20008", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property str20009() As String
            Get
                Return ResourceManager.GetString("str20009", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property str2001() As String
            Get
                Return ResourceManager.GetString("str2001", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property str20010() As String
            Get
                Return ResourceManager.GetString("str20010", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property str20011() As String
            Get
                Return ResourceManager.GetString("str20011", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property str20012() As String
            Get
                Return ResourceManager.GetString("str20012", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property str20013() As String
            Get
                Return ResourceManager.GetString("str20013", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property str20014() As String
            Get
                Return ResourceManager.GetString("str20014", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property str20015() As String
            Get
                Return ResourceManager.GetString("str20015", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property str20016() As String
            Get
                Return ResourceManager.GetString("str20016", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property str20017() As String
            Get
                Return ResourceManager.GetString("str20017", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property str20018() As String
            Get
                Return ResourceManager.GetString("str20018", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property str20019() As String
            Get
                Return ResourceManager.GetString("str20019", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property str2002() As String
            Get
                Return ResourceManager.GetString("str2002", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property str20020() As String
            Get
                Return ResourceManager.GetString("str20020", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property str20021() As String
            Get
                Return ResourceManager.GetString("str20021", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property str20022() As String
            Get
                Return ResourceManager.GetString("str20022", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property str20023() As String
            Get
                Return ResourceManager.GetString("str20023", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property str20024() As String
            Get
                Return ResourceManager.GetString("str20024", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property str20025() As String
            Get
                Return ResourceManager.GetString("str20025", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property str20026() As String
            Get
                Return ResourceManager.GetString("str20026", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property str20027() As String
            Get
                Return ResourceManager.GetString("str20027", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property str20028() As String
            Get
                Return ResourceManager.GetString("str20028", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property str20029() As String
            Get
                Return ResourceManager.GetString("str20029", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property str2003() As String
            Get
                Return ResourceManager.GetString("str2003", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property str20030() As String
            Get
                Return ResourceManager.GetString("str20030", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property str20031() As String
            Get
                Return ResourceManager.GetString("str20031", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property str20032() As String
            Get
                Return ResourceManager.GetString("str20032", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property str20033() As String
            Get
                Return ResourceManager.GetString("str20033", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property str20034() As String
            Get
                Return ResourceManager.GetString("str20034", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property str20035() As String
            Get
                Return ResourceManager.GetString("str20035", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property str20036() As String
            Get
                Return ResourceManager.GetString("str20036", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property str20037() As String
            Get
                Return ResourceManager.GetString("str20037", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property str20038() As String
            Get
                Return ResourceManager.GetString("str20038", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property str20039() As String
            Get
                Return ResourceManager.GetString("str20039", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property str2004() As String
            Get
                Return ResourceManager.GetString("str2004", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property str20040() As String
            Get
                Return ResourceManager.GetString("str20040", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property str20041() As String
            Get
                Return ResourceManager.GetString("str20041", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property str20042() As String
            Get
                Return ResourceManager.GetString("str20042", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property str20043() As String
            Get
                Return ResourceManager.GetString("str20043", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property str20044() As String
            Get
                Return ResourceManager.GetString("str20044", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property str20045() As String
            Get
                Return ResourceManager.GetString("str20045", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property str20046() As String
            Get
                Return ResourceManager.GetString("str20046", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property str20047() As String
            Get
                Return ResourceManager.GetString("str20047", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property str20048() As String
            Get
                Return ResourceManager.GetString("str20048", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property str20049() As String
            Get
                Return ResourceManager.GetString("str20049", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property str2005() As String
            Get
                Return ResourceManager.GetString("str2005", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property str20050() As String
            Get
                Return ResourceManager.GetString("str20050", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property str20051() As String
            Get
                Return ResourceManager.GetString("str20051", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property str20052() As String
            Get
                Return ResourceManager.GetString("str20052", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property str20053() As String
            Get
                Return ResourceManager.GetString("str20053", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property str20054() As String
            Get
                Return ResourceManager.GetString("str20054", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property str20055() As String
            Get
                Return ResourceManager.GetString("str20055", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property str20056() As String
            Get
                Return ResourceManager.GetString("str20056", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property str20057() As String
            Get
                Return ResourceManager.GetString("str20057", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property str20058() As String
            Get
                Return ResourceManager.GetString("str20058", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property str20059() As String
            Get
                Return ResourceManager.GetString("str20059", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property str2006() As String
            Get
                Return ResourceManager.GetString("str2006", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property str20060() As String
            Get
                Return ResourceManager.GetString("str20060", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property str20061() As String
            Get
                Return ResourceManager.GetString("str20061", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property str20062() As String
            Get
                Return ResourceManager.GetString("str20062", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property str20063() As String
            Get
                Return ResourceManager.GetString("str20063", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property str20064() As String
            Get
                Return ResourceManager.GetString("str20064", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property str20065() As String
            Get
                Return ResourceManager.GetString("str20065", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property str20066() As String
            Get
                Return ResourceManager.GetString("str20066", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property str20067() As String
            Get
                Return ResourceManager.GetString("str20067", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property str20068() As String
            Get
                Return ResourceManager.GetString("str20068", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property str20069() As String
            Get
                Return ResourceManager.GetString("str20069", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property str2007() As String
            Get
                Return ResourceManager.GetString("str2007", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property str20070() As String
            Get
                Return ResourceManager.GetString("str20070", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property str20071() As String
            Get
                Return ResourceManager.GetString("str20071", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property str20072() As String
            Get
                Return ResourceManager.GetString("str20072", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property str20073() As String
            Get
                Return ResourceManager.GetString("str20073", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property str20074() As String
            Get
                Return ResourceManager.GetString("str20074", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property str20075() As String
            Get
                Return ResourceManager.GetString("str20075", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property str20076() As String
            Get
                Return ResourceManager.GetString("str20076", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property str20077() As String
            Get
                Return ResourceManager.GetString("str20077", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property str20078() As String
            Get
                Return ResourceManager.GetString("str20078", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property str20079() As String
            Get
                Return ResourceManager.GetString("str20079", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property str2008() As String
            Get
                Return ResourceManager.GetString("str2008", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property str20080() As String
            Get
                Return ResourceManager.GetString("str20080", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property str20081() As String
            Get
                Return ResourceManager.GetString("str20081", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property str20082() As String
            Get
                Return ResourceManager.GetString("str20082", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property str20083() As String
            Get
                Return ResourceManager.GetString("str20083", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property str20084() As String
            Get
                Return ResourceManager.GetString("str20084", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property str20085() As String
            Get
                Return ResourceManager.GetString("str20085", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property str20086() As String
            Get
                Return ResourceManager.GetString("str20086", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property str20087() As String
            Get
                Return ResourceManager.GetString("str20087", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property str20088() As String
            Get
                Return ResourceManager.GetString("str20088", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property str20089() As String
            Get
                Return ResourceManager.GetString("str20089", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property str2009() As String
            Get
                Return ResourceManager.GetString("str2009", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property str20090() As String
            Get
                Return ResourceManager.GetString("str20090", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property str20091() As String
            Get
                Return ResourceManager.GetString("str20091", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property str20092() As String
            Get
                Return ResourceManager.GetString("str20092", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property str20093() As String
            Get
                Return ResourceManager.GetString("str20093", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property str20094() As String
            Get
                Return ResourceManager.GetString("str20094", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property str20095() As String
            Get
                Return ResourceManager.GetString("str20095", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property str20096() As String
            Get
                Return ResourceManager.GetString("str20096", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property str20097() As String
            Get
                Return ResourceManager.GetString("str20097", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property str20098() As String
            Get
                Return ResourceManager.GetString("str20098", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property str20099() As String
            Get
                Return ResourceManager.GetString("str20099", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property str201() As String
            Get
                Return ResourceManager.GetString("str201", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property str2010() As String
            Get
                Return ResourceManager.GetString("str2010", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property str20100() As String
            Get
                Return ResourceManager.GetString("str20100", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property str20101() As String
            Get
                Return ResourceManager.GetString("str20101", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property str20102() As String
            Get
                Return ResourceManager.GetString("str20102", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property str20103() As String
            Get
                Return ResourceManager.GetString("str20103", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property str20104() As String
            Get
                Return ResourceManager.GetString("str20104", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property str20105() As String
            Get
                Return ResourceManager.GetString("str20105", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property str20106() As String
            Get
                Return ResourceManager.GetString("str20106", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property str20107() As String
            Get
                Return ResourceManager.GetString("str20107", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property str20108() As String
            Get
                Return ResourceManager.GetString("str20108", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property str20109() As String
            Get
                Return ResourceManager.GetString("str20109", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property str2011() As String
            Get
                Return ResourceManager.GetString("str2011", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property str20110() As String
            Get
                Return ResourceManager.GetString("str20110", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property str20111() As String
            Get
                Return ResourceManager.GetString("str20111", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property str20112() As String
            Get
                Return ResourceManager.GetString("str20112", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property str20113() As String
            Get
                Return ResourceManager.GetString("str20113", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property str20114() As String
            Get
                Return ResourceManager.GetString("str20114", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property str20115() As String
            Get
                Return ResourceManager.GetString("str20115", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property str20116() As String
            Get
                Return ResourceManager.GetString("str20116", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property str20117() As String
            Get
                Return ResourceManager.GetString("str20117", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property str20118() As String
            Get
                Return ResourceManager.GetString("str20118", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property str20119() As String
            Get
                Return ResourceManager.GetString("str20119", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property str2012() As String
            Get
                Return ResourceManager.GetString("str2012", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property str20120() As String
            Get
                Return ResourceManager.GetString("str20120", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property str20121() As String
            Get
                Return ResourceManager.GetString("str20121", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property str20122() As String
            Get
                Return ResourceManager.GetString("str20122", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property str20123() As String
            Get
                Return ResourceManager.GetString("str20123", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property str20124() As String
            Get
                Return ResourceManager.GetString("str20124", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property str20125() As String
            Get
                Return ResourceManager.GetString("str20125", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property str20126() As String
            Get
                Return ResourceManager.GetString("str20126", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property str20127() As String
            Get
                Return ResourceManager.GetString("str20127", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property str20128() As String
            Get
                Return ResourceManager.GetString("str20128", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property str20129() As String
            Get
                Return ResourceManager.GetString("str20129", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property str2013() As String
            Get
                Return ResourceManager.GetString("str2013", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property str20130() As String
            Get
                Return ResourceManager.GetString("str20130", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property str20131() As String
            Get
                Return ResourceManager.GetString("str20131", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property str20132() As String
            Get
                Return ResourceManager.GetString("str20132", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property str20133() As String
            Get
                Return ResourceManager.GetString("str20133", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property str20134() As String
            Get
                Return ResourceManager.GetString("str20134", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property str20135() As String
            Get
                Return ResourceManager.GetString("str20135", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property str20136() As String
            Get
                Return ResourceManager.GetString("str20136", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property str20137() As String
            Get
                Return ResourceManager.GetString("str20137", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property str20138() As String
            Get
                Return ResourceManager.GetString("str20138", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property str20139() As String
            Get
                Return ResourceManager.GetString("str20139", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property str2014() As String
            Get
                Return ResourceManager.GetString("str2014", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property str20140() As String
            Get
                Return ResourceManager.GetString("str20140", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property str20141() As String
            Get
                Return ResourceManager.GetString("str20141", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property str20142() As String
            Get
                Return ResourceManager.GetString("str20142", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property str20143() As String
            Get
                Return ResourceManager.GetString("str20143", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property str20144() As String
            Get
                Return ResourceManager.GetString("str20144", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property str20145() As String
            Get
                Return ResourceManager.GetString("str20145", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property str20146() As String
            Get
                Return ResourceManager.GetString("str20146", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property str20147() As String
            Get
                Return ResourceManager.GetString("str20147", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property str20148() As String
            Get
                Return ResourceManager.GetString("str20148", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property str20149() As String
            Get
                Return ResourceManager.GetString("str20149", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property str2015() As String
            Get
                Return ResourceManager.GetString("str2015", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property str20150() As String
            Get
                Return ResourceManager.GetString("str20150", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property str20151() As String
            Get
                Return ResourceManager.GetString("str20151", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property str20152() As String
            Get
                Return ResourceManager.GetString("str20152", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property str20153() As String
            Get
                Return ResourceManager.GetString("str20153", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property str20154() As String
            Get
                Return ResourceManager.GetString("str20154", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property str20155() As String
            Get
                Return ResourceManager.GetString("str20155", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property str20156() As String
            Get
                Return ResourceManager.GetString("str20156", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property str20157() As String
            Get
                Return ResourceManager.GetString("str20157", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property str20158() As String
            Get
                Return ResourceManager.GetString("str20158", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property str20159() As String
            Get
                Return ResourceManager.GetString("str20159", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property str2016() As String
            Get
                Return ResourceManager.GetString("str2016", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property str20160() As String
            Get
                Return ResourceManager.GetString("str20160", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property str20161() As String
            Get
                Return ResourceManager.GetString("str20161", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property str20162() As String
            Get
                Return ResourceManager.GetString("str20162", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property str20163() As String
            Get
                Return ResourceManager.GetString("str20163", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property str20164() As String
            Get
                Return ResourceManager.GetString("str20164", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property str20165() As String
            Get
                Return ResourceManager.GetString("str20165", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property str20166() As String
            Get
                Return ResourceManager.GetString("str20166", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property str20167() As String
            Get
                Return ResourceManager.GetString("str20167", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property str20168() As String
            Get
                Return ResourceManager.GetString("str20168", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property str20169() As String
            Get
                Return ResourceManager.GetString("str20169", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property str2017() As String
            Get
                Return ResourceManager.GetString("str2017", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property str20170() As String
            Get
                Return ResourceManager.GetString("str20170", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property str20171() As String
            Get
                Return ResourceManager.GetString("str20171", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property str20172() As String
            Get
                Return ResourceManager.GetString("str20172", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property str20173() As String
            Get
                Return ResourceManager.GetString("str20173", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property str20174() As String
            Get
                Return ResourceManager.GetString("str20174", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property str20175() As String
            Get
                Return ResourceManager.GetString("str20175", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property str20176() As String
            Get
                Return ResourceManager.GetString("str20176", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property str20177() As String
            Get
                Return ResourceManager.GetString("str20177", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property str20178() As String
            Get
                Return ResourceManager.GetString("str20178", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property str20179() As String
            Get
                Return ResourceManager.GetString("str20179", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property str2018() As String
            Get
                Return ResourceManager.GetString("str2018", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property str20180() As String
            Get
                Return ResourceManager.GetString("str20180", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property str20181() As String
            Get
                Return ResourceManager.GetString("str20181", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property str20182() As String
            Get
                Return ResourceManager.GetString("str20182", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property str20183() As String
            Get
                Return ResourceManager.GetString("str20183", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property str20184() As String
            Get
                Return ResourceManager.GetString("str20184", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property str20185() As String
            Get
                Return ResourceManager.GetString("str20185", resourceCulture)
            End Get
        End Property
    End Module
End Namespace
