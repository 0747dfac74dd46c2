Option Strict On
Option Explicit On


Namespace My.Resources

    Partial Friend Module Resources

        Friend ReadOnly Property str30154() As String
            Get
                Return ResourceManager.GetString("str30154", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str30155() As String
            Get
                Return ResourceManager.GetString("str30155", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str30156() As String
            Get
                Return ResourceManager.GetString("str30156", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str30157() As String
            Get
                Return ResourceManager.GetString("str30157", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str30158() As String
            Get
                Return ResourceManager.GetString("str30158", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str30159() As String
            Get
                Return ResourceManager.GetString("str30159", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str30160() As String
            Get
                Return ResourceManager.GetString("str30160", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str30161() As String
            Get
                Return ResourceManager.GetString("str30161", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str30162() As String
            Get
                Return ResourceManager.GetString("str30162", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str30163() As String
            Get
                Return ResourceManager.GetString("str30163", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str30164() As String
            Get
                Return ResourceManager.GetString("str30164", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str30165() As String
            Get
                Return ResourceManager.GetString("str30165", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str30166() As String
            Get
                Return ResourceManager.GetString("str30166", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str30167() As String
            Get
                Return ResourceManager.GetString("str30167", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str30168() As String
            Get
                Return ResourceManager.GetString("str30168", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str30169() As String
            Get
                Return ResourceManager.GetString("str30169", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str30170() As String
            Get
                Return ResourceManager.GetString("str30170", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str30171() As String
            Get
                Return ResourceManager.GetString("str30171", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str30172() As String
            Get
                Return ResourceManager.GetString("str30172", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str30173() As String
            Get
                Return ResourceManager.GetString("str30173", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str30174() As String
            Get
                Return ResourceManager.GetString("str30174", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str30175() As String
            Get
                Return ResourceManager.GetString("str30175", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str30176() As String
            Get
                Return ResourceManager.GetString("str30176", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str30177() As String
            Get
                Return ResourceManager.GetString("str30177", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str30178() As String
            Get
                Return ResourceManager.GetString("str30178", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str30179() As String
            Get
                Return ResourceManager.GetString("str30179", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str30180() As String
            Get
                Return ResourceManager.GetString("str30180", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str30181() As String
            Get
                Return ResourceManager.GetString("str30181", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str30182() As String
            Get
                Return ResourceManager.GetString("str30182", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str30183() As String
            Get
                Return ResourceManager.GetString("str30183", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str30184() As String
            Get
                Return ResourceManager.GetString("str30184", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str30185() As String
            Get
                Return ResourceManager.GetString("str30185", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str30186() As String
            Get
                Return ResourceManager.GetString("str30186", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str30187() As String
            Get
                Return ResourceManager.GetString("str30187", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str30188() As String
            Get
                Return ResourceManager.GetString("str30188", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str30189() As String
            Get
                Return ResourceManager.GetString("str30189", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str30190() As String
            Get
                Return ResourceManager.GetString("str30190", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str30191() As String
            Get
                Return ResourceManager.GetString("str30191", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str30192() As String
            Get
                Return ResourceManager.GetString("str30192", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str30193() As String
            Get
                Return ResourceManager.GetString("str30193", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str30194() As String
            Get
                Return ResourceManager.GetString("str30194", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str30195() As String
            Get
                Return ResourceManager.GetString("str30195", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str30196() As String
            Get
                Return ResourceManager.GetString("str30196", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str30197() As String
            Get
                Return ResourceManager.GetString("str30197", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str30198() As String
            Get
                Return ResourceManager.GetString("str30198", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str30199() As String
            Get
                Return ResourceManager.GetString("str30199", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str30200() As String
            Get
                Return ResourceManager.GetString("str30200", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str30201() As String
            Get
                Return ResourceManager.GetString("str30201", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str30202() As String
            Get
                Return ResourceManager.GetString("str30202", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str30203() As String
            Get
                Return ResourceManager.GetString("str30203", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str30204() As String
            Get
                Return ResourceManager.GetString("str30204", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str30205() As String
            Get
                Return ResourceManager.GetString("str30205", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str30206() As String
            Get
                Return ResourceManager.GetString("str30206", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str30207() As String
            Get
                Return ResourceManager.GetString("str30207", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str30208() As String
            Get
                Return ResourceManager.GetString("str30208", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str30209() As String
            Get
                Return ResourceManager.GetString("str30209", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str30210() As String
            Get
                Return ResourceManager.GetString("str30210", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str30211() As String
            Get
                Return ResourceManager.GetString("str30211", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str30212() As String
            Get
                Return ResourceManager.GetString("str30212", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str30213() As String
            Get
                Return ResourceManager.GetString("str30213", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str30214() As String
            Get
                Return ResourceManager.GetString("str30214", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str30215() As String
            Get
                Return ResourceManager.GetString("str30215", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str30216() As String
            Get
                Return ResourceManager.GetString("str30216", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str30217() As String
            Get
                Return ResourceManager.GetString("str30217", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str30218() As String
            Get
                Return ResourceManager.GetString("str30218", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str30219() As String
            Get
                Return ResourceManager.GetString("str30219", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str30220() As String
            Get
                Return ResourceManager.GetString("str30220", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str30221() As String
            Get
                Return ResourceManager.GetString("str30221", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str30222() As String
            Get
                Return ResourceManager.GetString("str30222", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str30223() As String
            Get
                Return ResourceManager.GetString("str30223", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str30224() As String
            Get
                Return ResourceManager.GetString("str30224", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str30225() As String
            Get
                Return ResourceManager.GetString("str30225", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str30226() As String
            Get
                Return ResourceManager.GetString("str30226", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str30227() As String
            Get
                Return ResourceManager.GetString("str30227", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str30228() As String
            Get
                Return ResourceManager.GetString("str30228", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str30229() As String
            Get
                Return ResourceManager.GetString("str30229", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str30230() As String
            Get
                Return ResourceManager.GetString("str30230", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str30231() As String
            Get
                Return ResourceManager.GetString("str30231", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str30232() As String
            Get
                Return ResourceManager.GetString("str30232", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str31() As String
            Get
                Return ResourceManager.GetString("str31", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str31001() As String
            Get
                Return ResourceManager.GetString("str31001", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str31002() As String
            Get
                Return ResourceManager.GetString("str31002", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str31003() As String
            Get
                Return ResourceManager.GetString("str31003", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str31004() As String
            Get
                Return ResourceManager.GetString("str31004", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str31005() As String
            Get
                Return ResourceManager.GetString("str31005", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str31006() As String
            Get
                Return ResourceManager.GetString("str31006", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str31007() As String
            Get
                Return ResourceManager.GetString("str31007", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str31008() As String
            Get
                Return ResourceManager.GetString("str31008", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str31009() As String
            Get
                Return ResourceManager.GetString("str31009", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str31010() As String
            Get
                Return ResourceManager.GetString("str31010", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str31011() As String
            Get
                Return ResourceManager.GetString("str31011", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str31012() As String
            Get
                Return ResourceManager.GetString("str31012", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str31013() As String
            Get
                Return ResourceManager.GetString("str31013", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str31014() As String
            Get
                Return ResourceManager.GetString("str31014", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str31015() As String
            Get
                Return ResourceManager.GetString("str31015", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str31016() As String
            Get
                Return ResourceManager.GetString("str31016", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str31017() As String
            Get
                Return ResourceManager.GetString("str31017", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str31018() As String
            Get
                Return ResourceManager.GetString("str31018", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str31019() As String
            Get
                Return ResourceManager.GetString("str31019", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str31020() As String
            Get
                Return ResourceManager.GetString("str31020", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str31021() As String
            Get
                Return ResourceManager.GetString("str31021", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str31022() As String
            Get
                Return ResourceManager.GetString("str31022", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str31023() As String
            Get
                Return ResourceManager.GetString("str31023", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str31024() As String
            Get
                Return ResourceManager.GetString("str31024", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str31025() As String
            Get
                Return ResourceManager.GetString("str31025", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str31026() As String
            Get
                Return ResourceManager.GetString("str31026", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str31027() As String
            Get
                Return ResourceManager.GetString("str31027", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str31028() As String
            Get
                Return ResourceManager.GetString("str31028", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str31029() As String
            Get
                Return ResourceManager.GetString("str31029", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str31030() As String
            Get
                Return ResourceManager.GetString("str31030", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str31031() As String
            Get
                Return ResourceManager.GetString("str31031", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str31032() As String
            Get
                Return ResourceManager.GetString("str31032", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str31033() As String
            Get
                Return ResourceManager.GetString("str31033", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str31034() As String
            Get
                Return ResourceManager.GetString("str31034", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str31035() As String
            Get
                Return ResourceManager.GetString("str31035", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str31036() As String
            Get
                Return ResourceManager.GetString("str31036", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str31037() As String
            Get
                Return ResourceManager.GetString("str31037", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str31038() As String
            Get
                Return ResourceManager.GetString("str31038", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str31039() As String
            Get
                Return ResourceManager.GetString("str31039", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str31040() As String
            Get
                Return ResourceManager.GetString("str31040", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str31041() As String
            Get
                Return ResourceManager.GetString("str31041", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str31042() As String
            Get
                Return ResourceManager.GetString("str31042", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str31043() As String
            Get
                Return ResourceManager.GetString("str31043", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str31044() As String
            Get
                Return ResourceManager.GetString("str31044", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str31045() As String
            Get
                Return ResourceManager.GetString("str31045", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str31046() As String
            Get
                Return ResourceManager.GetString("str31046", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str31047() As String
            Get
                Return ResourceManager.GetString("str31047", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str31048() As String
            Get
                Return ResourceManager.GetString("str31048", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str31049() As String
            Get
                Return ResourceManager.GetString("str31049", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str31050() As String
            Get
                Return ResourceManager.GetString("str31050", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str32() As String
            Get
                Return ResourceManager.GetString("str32", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str32001() As String
            Get
                Return ResourceManager.GetString("str32001", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str32002() As String
            Get
                Return ResourceManager.GetString("str32002", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str32003() As String
            Get
                Return ResourceManager.GetString("str32003", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str32004() As String
            Get
                Return ResourceManager.GetString("str32004", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str32005() As String
            Get
                Return ResourceManager.GetString("str32005", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str32006() As String
            Get
                Return ResourceManager.GetString("str32006", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str32007() As String
            Get
                Return ResourceManager.GetString("str32007", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str32008() As String
            Get
                Return ResourceManager.GetString("str32008", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str32009() As String
            Get
                Return ResourceManager.GetString("str32009", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str32010() As String
            Get
                Return ResourceManager.GetString("str32010", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str32011() As String
            Get
                Return ResourceManager.GetString("str32011", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str32012() As String
            Get
                Return ResourceManager.GetString("str32012", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str32013() As String
            Get
                Return ResourceManager.GetString("str32013", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str32014() As String
            Get
                Return ResourceManager.GetString("str32014", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str32015() As String
            Get
                Return ResourceManager.GetString("str32015", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str32016() As String
            Get
                Return ResourceManager.GetString("str32016", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str32017() As String
            Get
                Return ResourceManager.GetString("str32017", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str32018() As String
            Get
                Return ResourceManager.GetString("str32018", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str32019() As String
            Get
                Return ResourceManager.GetString("str32019", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str32020() As String
            Get
                Return ResourceManager.GetString("str32020", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str32021() As String
            Get
                Return ResourceManager.GetString("str32021", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str32022() As String
            Get
                Return ResourceManager.GetString("str32022", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str32023() As String
            Get
                Return ResourceManager.GetString("str32023", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str32024() As String
            Get
                Return ResourceManager.GetString("str32024", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str32025() As String
            Get
                Return ResourceManager.GetString("str32025", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str32026() As String
            Get
                Return ResourceManager.GetString("str32026", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str32027() As String
            Get
                Return ResourceManager.GetString("str32027", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str32028() As String
            Get
                Return ResourceManager.GetString("str32028", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str32029() As String
            Get
                Return ResourceManager.GetString("str32029", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str32030() As String
            Get
                Return ResourceManager.GetString("str32030", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str32031() As String
            Get
                Return ResourceManager.GetString("str32031", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str32032() As String
            Get
                Return ResourceManager.GetString("str32032", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str32033() As String
            Get
                Return ResourceManager.GetString("str32033", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str32034() As String
            Get
                Return ResourceManager.GetString("str32034", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str32035() As String
            Get
                Return ResourceManager.GetString("str32035", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str32036() As String
            Get
                Return ResourceManager.GetString("str32036", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str32037() As String
            Get
                Return ResourceManager.GetString("str32037", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str32038() As String
            Get
                Return ResourceManager.GetString("str32038", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str32039() As String
            Get
                Return ResourceManager.GetString("str32039", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str32040() As String
            Get
                Return ResourceManager.GetString("str32040", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str32041() As String
            Get
                Return ResourceManager.GetString("str32041", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str32042() As String
            Get
                Return ResourceManager.GetString("str32042", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str32043() As String
            Get
                Return ResourceManager.GetString("str32043", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str32044() As String
            Get
                Return ResourceManager.GetString("str32044", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str32045() As String
            Get
                Return ResourceManager.GetString("str32045", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str32046() As String
            Get
                Return ResourceManager.GetString("str32046", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str32047() As String
            Get
                Return ResourceManager.GetString("str32047", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str32048() As String
            Get
                Return ResourceManager.GetString("str32048", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str32049() As String
            Get
                Return ResourceManager.GetString("str32049", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str32050() As String
            Get
                Return ResourceManager.GetString("str32050", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str32051() As String
            Get
                Return ResourceManager.GetString("str32051", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str32052() As String
            Get
                Return ResourceManager.GetString("str32052", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str32053() As String
            Get
                Return ResourceManager.GetString("str32053", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str32054() As String
            Get
                Return ResourceManager.GetString("str32054", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str32055() As String
            Get
                Return ResourceManager.GetString("str32055", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str32056() As String
            Get
                Return ResourceManager.GetString("str32056", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str32057() As String
            Get
                Return ResourceManager.GetString("str32057", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str32058() As String
            Get
                Return ResourceManager.GetString("str32058", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str32059() As String
            Get
                Return ResourceManager.GetString("str32059", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str32060() As String
            Get
                Return ResourceManager.GetString("str32060", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str32061() As String
            Get
                Return ResourceManager.GetString("str32061", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str32062() As String
            Get
                Return ResourceManager.GetString("str32062", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str32063() As String
            Get
                Return ResourceManager.GetString("str32063", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str32064() As String
            Get
                Return ResourceManager.GetString("str32064", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str32065() As String
            Get
                Return ResourceManager.GetString("str32065", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str32066() As String
            Get
                Return ResourceManager.GetString("str32066", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str32067() As String
            Get
                Return ResourceManager.GetString("str32067", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str32068() As String
            Get
                Return ResourceManager.GetString("str32068", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str32069() As String
            Get
                Return ResourceManager.GetString("str32069", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str32070() As String
            Get
                Return ResourceManager.GetString("str32070", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str32071() As String
            Get
                Return ResourceManager.GetString("str32071", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str32072() As String
            Get
                Return ResourceManager.GetString("str32072", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str32073() As String
            Get
                Return ResourceManager.GetString("str32073", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str32074() As String
            Get
                Return ResourceManager.GetString("str32074", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str32075() As String
            Get
                Return ResourceManager.GetString("str32075", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str32076() As String
            Get
                Return ResourceManager.GetString("str32076", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str32077() As String
            Get
                Return ResourceManager.GetString("str32077", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str32078() As String
            Get
                Return ResourceManager.GetString("str32078", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str32079() As String
            Get
                Return ResourceManager.GetString("str32079", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str32080() As String
            Get
                Return ResourceManager.GetString("str32080", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str32081() As String
            Get
                Return ResourceManager.GetString("str32081", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str32082() As String
            Get
                Return ResourceManager.GetString("str32082", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str32083() As String
            Get
                Return ResourceManager.GetString("str32083", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str32084() As String
            Get
                Return ResourceManager.GetString("str32084", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str32085() As String
            Get
                Return ResourceManager.GetString("str32085", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str32086() As String
            Get
                Return ResourceManager.GetString("str32086", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str32087() As String
            Get
                Return ResourceManager.GetString("str32087", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str32088() As String
            Get
                Return ResourceManager.GetString("str32088", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str32089() As String
            Get
                Return ResourceManager.GetString("str32089", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str32090() As String
            Get
                Return ResourceManager.GetString("str32090", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str32091() As String
            Get
                Return ResourceManager.GetString("str32091", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str32092() As String
            Get
                Return ResourceManager.GetString("str32092", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str32093() As String
            Get
                Return ResourceManager.GetString("str32093", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str32094() As String
            Get
                Return ResourceManager.GetString("str32094", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str32095() As String
            Get
                Return ResourceManager.GetString("str32095", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str32096() As String
            Get
                Return ResourceManager.GetString("str32096", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str32097() As String
            Get
                Return ResourceManager.GetString("str32097", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str32098() As String
            Get
                Return ResourceManager.GetString("str32098", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str32099() As String
            Get
                Return ResourceManager.GetString("str32099", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str32100() As String
            Get
                Return ResourceManager.GetString("str32100", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str32201() As String
            Get
                Return ResourceManager.GetString("str32201", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str33() As String
            Get
                Return ResourceManager.GetString("str33", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str33001() As String
            Get
                Return ResourceManager.GetString("str33001", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str33002() As String
            Get
                Return ResourceManager.GetString("str33002", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str33003() As String
            Get
                Return ResourceManager.GetString("str33003", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str34() As String
            Get
                Return ResourceManager.GetString("str34", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str34001() As String
            Get
                Return ResourceManager.GetString("str34001", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str34002() As String
            Get
                Return ResourceManager.GetString("str34002", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str34003() As String
            Get
                Return ResourceManager.GetString("str34003", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str34004() As String
            Get
                Return ResourceManager.GetString("str34004", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str34005() As String
            Get
                Return ResourceManager.GetString("str34005", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str34006() As String
            Get
                Return ResourceManager.GetString("str34006", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str34007() As String
            Get
                Return ResourceManager.GetString("str34007", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str34008() As String
            Get
                Return ResourceManager.GetString("str34008", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str34009() As String
            Get
                Return ResourceManager.GetString("str34009", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str34010() As String
            Get
                Return ResourceManager.GetString("str34010", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str34011() As String
            Get
                Return ResourceManager.GetString("str34011", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str34012() As String
            Get
                Return ResourceManager.GetString("str34012", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str34013() As String
            Get
                Return ResourceManager.GetString("str34013", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str34014() As String
            Get
                Return ResourceManager.GetString("str34014", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str34015() As String
            Get
                Return ResourceManager.GetString("str34015", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str34016() As String
            Get
                Return ResourceManager.GetString("str34016", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str34017() As String
            Get
                Return ResourceManager.GetString("str34017", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str34018() As String
            Get
                Return ResourceManager.GetString("str34018", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str34019() As String
            Get
                Return ResourceManager.GetString("str34019", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str34020() As String
            Get
                Return ResourceManager.GetString("str34020", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str34021() As String
            Get
                Return ResourceManager.GetString("str34021", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str34022() As String
            Get
                Return ResourceManager.GetString("str34022", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str34023() As String
            Get
                Return ResourceManager.GetString("str34023", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str34027() As String
            Get
                Return ResourceManager.GetString("str34027", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str34028() As String
            Get
                Return ResourceManager.GetString("str34028", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str34029() As String
            Get
                Return ResourceManager.GetString("str34029", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str34030() As String
            Get
                Return ResourceManager.GetString("str34030", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str34031() As String
            Get
                Return ResourceManager.GetString("str34031", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str34032() As String
            Get
                Return ResourceManager.GetString("str34032", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str34033() As String
            Get
                Return ResourceManager.GetString("str34033", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str34034() As String
            Get
                Return ResourceManager.GetString("str34034", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str34035() As String
            Get
                Return ResourceManager.GetString("str34035", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str34036() As String
            Get
                Return ResourceManager.GetString("str34036", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str34037() As String
            Get
                Return ResourceManager.GetString("str34037", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str34038() As String
            Get
                Return ResourceManager.GetString("str34038", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str34039() As String
            Get
                Return ResourceManager.GetString("str34039", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str34040() As String
            Get
                Return ResourceManager.GetString("str34040", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str34041() As String
            Get
                Return ResourceManager.GetString("str34041", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str34042() As String
            Get
                Return ResourceManager.GetString("str34042", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str34043() As String
            Get
                Return ResourceManager.GetString("str34043", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str34044() As String
            Get
                Return ResourceManager.GetString("str34044", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str34045() As String
            Get
                Return ResourceManager.GetString("str34045", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str34046() As String
            Get
                Return ResourceManager.GetString("str34046", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str34047() As String
            Get
                Return ResourceManager.GetString("str34047", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str34048() As String
            Get
                Return ResourceManager.GetString("str34048", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str34049() As String
            Get
                Return ResourceManager.GetString("str34049", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str34050() As String
            Get
                Return ResourceManager.GetString("str34050", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str34051() As String
            Get
                Return ResourceManager.GetString("str34051", resourceCulture)
            End Get
        End Property
    End Module
End Namespace
