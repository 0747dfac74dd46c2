Option Strict On
Option Explicit On

Imports System

Partial Friend Class Resources

    Friend Shared ReadOnly Property str10241() As String
        Get
            Return ResourceManager.GetString("str10241", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str10242() As String
        Get
            Return ResourceManager.GetString("str10242", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str10243() As String
        Get
            Return ResourceManager.GetString("str10243", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str10244() As String
        Get
            Return ResourceManager.GetString("str10244", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str10245() As String
        Get
            Return ResourceManager.GetString("str10245", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str10246() As String
        Get
            Return ResourceManager.GetString("str10246", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str10247() As String
        Get
            Return ResourceManager.GetString("str10247", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str10248() As String
        Get
            Return ResourceManager.GetString("str10248", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str10249() As String
        Get
            Return ResourceManager.GetString("str10249", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str1025() As String
        Get
            Return ResourceManager.GetString("str1025", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str10250() As String
        Get
            Return ResourceManager.GetString("str10250", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str10251() As String
        Get
            Return ResourceManager.GetString("str10251", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str10252() As String
        Get
            Return ResourceManager.GetString("str10252", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str10253() As String
        Get
            Return ResourceManager.GetString("str10253", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str1026() As String
        Get
            Return ResourceManager.GetString("str1026", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str1027() As String
        Get
            Return ResourceManager.GetString("str1027", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str1028() As String
        Get
            Return ResourceManager.GetString("str1028", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str1029() As String
        Get
            Return ResourceManager.GetString("str1029", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str103() As String
        Get
            Return ResourceManager.GetString("str103", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str1030() As String
        Get
            Return ResourceManager.GetString("str1030", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str1031() As String
        Get
            Return ResourceManager.GetString("str1031", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str1032() As String
        Get
            Return ResourceManager.GetString("str1032", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str1033() As String
        Get
            Return ResourceManager.GetString("str1033", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str1034() As String
        Get
            Return ResourceManager.GetString("str1034", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str1035() As String
        Get
            Return ResourceManager.GetString("str1035", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str1036() As String
        Get
            Return ResourceManager.GetString("str1036", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str1037() As String
        Get
            Return ResourceManager.GetString("str1037", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str1038() As String
        Get
            Return ResourceManager.GetString("str1038", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str1039() As String
        Get
            Return ResourceManager.GetString("str1039", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str104() As String
        Get
            Return ResourceManager.GetString("str104", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str1040() As String
        Get
            Return ResourceManager.GetString("str1040", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str1041() As String
        Get
            Return ResourceManager.GetString("str1041", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str1042() As String
        Get
            Return ResourceManager.GetString("str1042", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str1043() As String
        Get
            Return ResourceManager.GetString("str1043", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str1044() As String
        Get
            Return ResourceManager.GetString("str1044", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str1045() As String
        Get
            Return ResourceManager.GetString("str1045", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str1046() As String
        Get
            Return ResourceManager.GetString("str1046", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str1047() As String
        Get
            Return ResourceManager.GetString("str1047", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str1048() As String
        Get
            Return ResourceManager.GetString("str1048", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str1049() As String
        Get
            Return ResourceManager.GetString("str1049", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str105() As String
        Get
            Return ResourceManager.GetString("str105", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str1050() As String
        Get
            Return ResourceManager.GetString("str1050", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str1051() As String
        Get
            Return ResourceManager.GetString("str1051", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str1052() As String
        Get
            Return ResourceManager.GetString("str1052", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str106() As String
        Get
            Return ResourceManager.GetString("str106", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str107() As String
        Get
            Return ResourceManager.GetString("str107", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str108() As String
        Get
            Return ResourceManager.GetString("str108", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str109() As String
        Get
            Return ResourceManager.GetString("str109", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str11() As String
        Get
            Return ResourceManager.GetString("str11", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str110() As String
        Get
            Return ResourceManager.GetString("str110", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str11001() As String
        Get
            Return ResourceManager.GetString("str11001", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str11002() As String
        Get
            Return ResourceManager.GetString("str11002", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str11003() As String
        Get
            Return ResourceManager.GetString("str11003", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str11004() As String
        Get
            Return ResourceManager.GetString("str11004", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str11005() As String
        Get
            Return ResourceManager.GetString("str11005", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str11006() As String
        Get
            Return ResourceManager.GetString("str11006", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str11007() As String
        Get
            Return ResourceManager.GetString("str11007", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str11008() As String
        Get
            Return ResourceManager.GetString("str11008", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str11009() As String
        Get
            Return ResourceManager.GetString("str11009", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str11010() As String
        Get
            Return ResourceManager.GetString("str11010", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str11011() As String
        Get
            Return ResourceManager.GetString("str11011", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str11012() As String
        Get
            Return ResourceManager.GetString("str11012", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str11013() As String
        Get
            Return ResourceManager.GetString("str11013", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str11014() As String
        Get
            Return ResourceManager.GetString("str11014", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str11015() As String
        Get
            Return ResourceManager.GetString("str11015", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str11016() As String
        Get
            Return ResourceManager.GetString("str11016", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str11017() As String
        Get
            Return ResourceManager.GetString("str11017", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str11018() As String
        Get
            Return ResourceManager.GetString("str11018", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str11019() As String
        Get
            Return ResourceManager.GetString("str11019", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str11020() As String
        Get
            Return ResourceManager.GetString("str11020", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str11021() As String
        Get
            Return ResourceManager.GetString("str11021", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str11022() As String
        Get
            Return ResourceManager.GetString("str11022", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str11023() As String
        Get
            Return ResourceManager.GetString("str11023", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str11024() As String
        Get
            Return ResourceManager.GetString("str11024", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str11025() As String
        Get
            Return ResourceManager.GetString("str11025", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str11026() As String
        Get
            Return ResourceManager.GetString("str11026", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str11027() As String
        Get
            Return ResourceManager.GetString("str11027", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str11028() As String
        Get
            Return ResourceManager.GetString("str11028", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str11029() As String
        Get
            Return ResourceManager.GetString("str11029", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str11030() As String
        Get
            Return ResourceManager.GetString("str11030", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str11031() As String
        Get
            Return ResourceManager.GetString("str11031", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str11032() As String
        Get
            Return ResourceManager.GetString("str11032", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str11033() As String
        Get
            Return ResourceManager.GetString("str11033", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str11034() As String
        Get
            Return ResourceManager.GetString("str11034", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str11035() As String
        Get
            Return ResourceManager.GetString("str11035", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str11036() As String
        Get
            Return ResourceManager.GetString("str11036", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str11037() As String
        Get
            Return ResourceManager.GetString("str11037", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str11038() As String
        Get
            Return ResourceManager.GetString("str11038", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str11039() As String
        Get
            Return ResourceManager.GetString("str11039", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str11040() As String
        Get
            Return ResourceManager.GetString("str11040", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str11041() As String
        Get
            Return ResourceManager.GetString("str11041", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str11042() As String
        Get
            Return ResourceManager.GetString("str11042", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str11043() As String
        Get
            Return ResourceManager.GetString("str11043", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str11044() As String
        Get
            Return ResourceManager.GetString("str11044", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str11045() As String
        Get
            Return ResourceManager.GetString("str11045", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str11046() As String
        Get
            Return ResourceManager.GetString("str11046", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str11047() As String
        Get
            Return ResourceManager.GetString("str11047", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str11048() As String
        Get
            Return ResourceManager.GetString("str11048", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str11049() As String
        Get
            Return ResourceManager.GetString("str11049", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str11050() As String
        Get
            Return ResourceManager.GetString("str11050", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str11051() As String
        Get
            Return ResourceManager.GetString("str11051", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str11052() As String
        Get
            Return ResourceManager.GetString("str11052", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str111() As String
        Get
            Return ResourceManager.GetString("str111", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str112() As String
        Get
            Return ResourceManager.GetString("str112", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str113() As String
        Get
            Return ResourceManager.GetString("str113", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str114() As String
        Get
            Return ResourceManager.GetString("str114", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str115() As String
        Get
            Return ResourceManager.GetString("str115", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str116() As String
        Get
            Return ResourceManager.GetString("str116", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str117() As String
        Get
            Return ResourceManager.GetString("str117", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str118() As String
        Get
            Return ResourceManager.GetString("str118", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str119() As String
        Get
            Return ResourceManager.GetString("str119", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str12() As String
        Get
            Return ResourceManager.GetString("str12", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str120() As String
        Get
            Return ResourceManager.GetString("str120", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str12001() As String
        Get
            Return ResourceManager.GetString("str12001", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str12002() As String
        Get
            Return ResourceManager.GetString("str12002", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str12003() As String
        Get
            Return ResourceManager.GetString("str12003", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str12004() As String
        Get
            Return ResourceManager.GetString("str12004", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str12005() As String
        Get
            Return ResourceManager.GetString("str12005", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str12006() As String
        Get
            Return ResourceManager.GetString("str12006", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str12007() As String
        Get
            Return ResourceManager.GetString("str12007", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str12008() As String
        Get
            Return ResourceManager.GetString("str12008", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str12009() As String
        Get
            Return ResourceManager.GetString("str12009", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str12010() As String
        Get
            Return ResourceManager.GetString("str12010", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str12011() As String
        Get
            Return ResourceManager.GetString("str12011", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str12012() As String
        Get
            Return ResourceManager.GetString("str12012", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str12013() As String
        Get
            Return ResourceManager.GetString("str12013", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str12014() As String
        Get
            Return ResourceManager.GetString("str12014", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str12015() As String
        Get
            Return ResourceManager.GetString("str12015", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str12016() As String
        Get
            Return ResourceManager.GetString("str12016", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str12017() As String
        Get
            Return ResourceManager.GetString("str12017", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str12018() As String
        Get
            Return ResourceManager.GetString("str12018", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str12019() As String
        Get
            Return ResourceManager.GetString("str12019", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str12020() As String
        Get
            Return ResourceManager.GetString("str12020", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str12021() As String
        Get
            Return ResourceManager.GetString("str12021", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str12022() As String
        Get
            Return ResourceManager.GetString("str12022", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str12023() As String
        Get
            Return ResourceManager.GetString("str12023", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str12024() As String
        Get
            Return ResourceManager.GetString("str12024", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str12025() As String
        Get
            Return ResourceManager.GetString("str12025", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str12026() As String
        Get
            Return ResourceManager.GetString("str12026", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str12027() As String
        Get
            Return ResourceManager.GetString("str12027", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str12028() As String
        Get
            Return ResourceManager.GetString("str12028", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str12029() As String
        Get
            Return ResourceManager.GetString("str12029", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str12030() As String
        Get
            Return ResourceManager.GetString("str12030", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str12031() As String
        Get
            Return ResourceManager.GetString("str12031", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str12032() As String
        Get
            Return ResourceManager.GetString("str12032", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str12033() As String
        Get
            Return ResourceManager.GetString("str12033", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str12034() As String
        Get
            Return ResourceManager.GetString("str12034", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str12035() As String
        Get
            Return ResourceManager.GetString("str12035", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str12036() As String
        Get
            Return ResourceManager.GetString("str12036", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str12037() As String
        Get
            Return ResourceManager.GetString("str12037", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str12038() As String
        Get
            Return ResourceManager.GetString("str12038", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str12039() As String
        Get
            Return ResourceManager.GetString("str12039", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str12040() As String
        Get
            Return ResourceManager.GetString("str12040", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str12041() As String
        Get
            Return ResourceManager.GetString("str12041", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str12042() As String
        Get
            Return ResourceManager.GetString("str12042", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str12043() As String
        Get
            Return ResourceManager.GetString("str12043", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str12044() As String
        Get
            Return ResourceManager.GetString("str12044", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str12045() As String
        Get
            Return ResourceManager.GetString("str12045", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str12046() As String
        Get
            Return ResourceManager.GetString("str12046", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str12047() As String
        Get
            Return ResourceManager.GetString("str12047", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str12048() As String
        Get
            Return ResourceManager.GetString("str12048", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str12049() As String
        Get
            Return ResourceManager.GetString("str12049", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str12050() As String
        Get
            Return ResourceManager.GetString("str12050", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str12051() As String
        Get
            Return ResourceManager.GetString("str12051", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str12052() As String
        Get
            Return ResourceManager.GetString("str12052", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str12053() As String
        Get
            Return ResourceManager.GetString("str12053", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str12054() As String
        Get
            Return ResourceManager.GetString("str12054", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str12055() As String
        Get
            Return ResourceManager.GetString("str12055", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str12056() As String
        Get
            Return ResourceManager.GetString("str12056", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str12057() As String
        Get
            Return ResourceManager.GetString("str12057", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str12058() As String
        Get
            Return ResourceManager.GetString("str12058", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str12059() As String
        Get
            Return ResourceManager.GetString("str12059", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str12060() As String
        Get
            Return ResourceManager.GetString("str12060", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str12061() As String
        Get
            Return ResourceManager.GetString("str12061", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str12062() As String
        Get
            Return ResourceManager.GetString("str12062", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str12063() As String
        Get
            Return ResourceManager.GetString("str12063", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str12064() As String
        Get
            Return ResourceManager.GetString("str12064", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str12065() As String
        Get
            Return ResourceManager.GetString("str12065", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str12066() As String
        Get
            Return ResourceManager.GetString("str12066", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str12067() As String
        Get
            Return ResourceManager.GetString("str12067", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str12068() As String
        Get
            Return ResourceManager.GetString("str12068", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str12069() As String
        Get
            Return ResourceManager.GetString("str12069", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str12070() As String
        Get
            Return ResourceManager.GetString("str12070", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str12071() As String
        Get
            Return ResourceManager.GetString("str12071", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str12072() As String
        Get
            Return ResourceManager.GetString("str12072", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str12073() As String
        Get
            Return ResourceManager.GetString("str12073", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str12074() As String
        Get
            Return ResourceManager.GetString("str12074", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str12075() As String
        Get
            Return ResourceManager.GetString("str12075", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str12076() As String
        Get
            Return ResourceManager.GetString("str12076", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str12077() As String
        Get
            Return ResourceManager.GetString("str12077", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str12078() As String
        Get
            Return ResourceManager.GetString("str12078", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str12079() As String
        Get
            Return ResourceManager.GetString("str12079", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str12080() As String
        Get
            Return ResourceManager.GetString("str12080", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str12081() As String
        Get
            Return ResourceManager.GetString("str12081", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str12082() As String
        Get
            Return ResourceManager.GetString("str12082", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str12083() As String
        Get
            Return ResourceManager.GetString("str12083", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str12084() As String
        Get
            Return ResourceManager.GetString("str12084", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str12085() As String
        Get
            Return ResourceManager.GetString("str12085", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str12086() As String
        Get
            Return ResourceManager.GetString("str12086", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str12087() As String
        Get
            Return ResourceManager.GetString("str12087", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str12088() As String
        Get
            Return ResourceManager.GetString("str12088", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str12089() As String
        Get
            Return ResourceManager.GetString("str12089", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str12090() As String
        Get
            Return ResourceManager.GetString("str12090", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str12091() As String
        Get
            Return ResourceManager.GetString("str12091", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str12092() As String
        Get
            Return ResourceManager.GetString("str12092", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str12093() As String
        Get
            Return ResourceManager.GetString("str12093", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str12094() As String
        Get
            Return ResourceManager.GetString("str12094", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str12095() As String
        Get
            Return ResourceManager.GetString("str12095", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str12096() As String
        Get
            Return ResourceManager.GetString("str12096", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str12097() As String
        Get
            Return ResourceManager.GetString("str12097", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str12098() As String
        Get
            Return ResourceManager.GetString("str12098", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str12099() As String
        Get
            Return ResourceManager.GetString("str12099", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str121() As String
        Get
            Return ResourceManager.GetString("str121", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str12100() As String
        Get
            Return ResourceManager.GetString("str12100", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str12101() As String
        Get
            Return ResourceManager.GetString("str12101", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str12102() As String
        Get
            Return ResourceManager.GetString("str12102", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str12103() As String
        Get
            Return ResourceManager.GetString("str12103", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str122() As String
        Get
            Return ResourceManager.GetString("str122", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str12201() As String
        Get
            Return ResourceManager.GetString("str12201", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str12202() As String
        Get
            Return ResourceManager.GetString("str12202", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str12203() As String
        Get
            Return ResourceManager.GetString("str12203", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str12204() As String
        Get
            Return ResourceManager.GetString("str12204", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str12205() As String
        Get
            Return ResourceManager.GetString("str12205", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str12206() As String
        Get
            Return ResourceManager.GetString("str12206", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str12207() As String
        Get
            Return ResourceManager.GetString("str12207", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str12208() As String
        Get
            Return ResourceManager.GetString("str12208", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str12254() As String
        Get
            Return ResourceManager.GetString("str12254", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str123() As String
        Get
            Return ResourceManager.GetString("str123", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str124() As String
        Get
            Return ResourceManager.GetString("str124", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str125() As String
        Get
            Return ResourceManager.GetString("str125", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str126() As String
        Get
            Return ResourceManager.GetString("str126", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str127() As String
        Get
            Return ResourceManager.GetString("str127", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str128() As String
        Get
            Return ResourceManager.GetString("str128", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str129() As String
        Get
            Return ResourceManager.GetString("str129", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str13() As String
        Get
            Return ResourceManager.GetString("str13", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str130() As String
        Get
            Return ResourceManager.GetString("str130", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str13001() As String
        Get
            Return ResourceManager.GetString("str13001", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str13002() As String
        Get
            Return ResourceManager.GetString("str13002", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str13003() As String
        Get
            Return ResourceManager.GetString("str13003", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str13004() As String
        Get
            Return ResourceManager.GetString("str13004", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str131() As String
        Get
            Return ResourceManager.GetString("str131", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str132() As String
        Get
            Return ResourceManager.GetString("str132", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str133() As String
        Get
            Return ResourceManager.GetString("str133", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str134() As String
        Get
            Return ResourceManager.GetString("str134", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str135() As String
        Get
            Return ResourceManager.GetString("str135", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str136() As String
        Get
            Return ResourceManager.GetString("str136", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str137() As String
        Get
            Return ResourceManager.GetString("str137", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str138() As String
        Get
            Return ResourceManager.GetString("str138", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str139() As String
        Get
            Return ResourceManager.GetString("str139", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str14() As String
        Get
            Return ResourceManager.GetString("str14", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str140() As String
        Get
            Return ResourceManager.GetString("str140", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str14001() As String
        Get
            Return ResourceManager.GetString("str14001", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str14002() As String
        Get
            Return ResourceManager.GetString("str14002", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str14003() As String
        Get
            Return ResourceManager.GetString("str14003", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str14004() As String
        Get
            Return ResourceManager.GetString("str14004", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str14005() As String
        Get
            Return ResourceManager.GetString("str14005", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str14006() As String
        Get
            Return ResourceManager.GetString("str14006", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str14007() As String
        Get
            Return ResourceManager.GetString("str14007", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str14008() As String
        Get
            Return ResourceManager.GetString("str14008", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str14009() As String
        Get
            Return ResourceManager.GetString("str14009", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str14010() As String
        Get
            Return ResourceManager.GetString("str14010", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str14011() As String
        Get
            Return ResourceManager.GetString("str14011", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str14012() As String
        Get
            Return ResourceManager.GetString("str14012", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str14013() As String
        Get
            Return ResourceManager.GetString("str14013", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str14014() As String
        Get
            Return ResourceManager.GetString("str14014", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str14015() As String
        Get
            Return ResourceManager.GetString("str14015", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str14016() As String
        Get
            Return ResourceManager.GetString("str14016", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str14017() As String
        Get
            Return ResourceManager.GetString("str14017", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str14018() As String
        Get
            Return ResourceManager.GetString("str14018", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str14019() As String
        Get
            Return ResourceManager.GetString("str14019", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str14020() As String
        Get
            Return ResourceManager.GetString("str14020", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str14021() As String
        Get
            Return ResourceManager.GetString("str14021", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str14022() As String
        Get
            Return ResourceManager.GetString("str14022", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str14023() As String
        Get
            Return ResourceManager.GetString("str14023", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str14027() As String
        Get
            Return ResourceManager.GetString("str14027", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str14028() As String
        Get
            Return ResourceManager.GetString("str14028", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str14029() As String
        Get
            Return ResourceManager.GetString("str14029", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str14030() As String
        Get
            Return ResourceManager.GetString("str14030", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str14031() As String
        Get
            Return ResourceManager.GetString("str14031", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str14032() As String
        Get
            Return ResourceManager.GetString("str14032", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str14033() As String
        Get
            Return ResourceManager.GetString("str14033", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str14034() As String
        Get
            Return ResourceManager.GetString("str14034", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str14035() As String
        Get
            Return ResourceManager.GetString("str14035", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str14036() As String
        Get
            Return ResourceManager.GetString("str14036", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str14037() As String
        Get
            Return ResourceManager.GetString("str14037", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str14038() As String
        Get
            Return ResourceManager.GetString("str14038", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str14039() As String
        Get
            Return ResourceManager.GetString("str14039", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str14040() As String
        Get
            Return ResourceManager.GetString("str14040", resourceCulture)
        End Get
    End Property
End Class
