Option Strict On
Option Explicit On

Imports System

Partial Friend Class Resources

    Friend Shared ReadOnly Property str30019() As String
        Get
            Return ResourceManager.GetString("str30019", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str3002() As String
        Get
            Return ResourceManager.GetString("str3002", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str30020() As String
        Get
            Return ResourceManager.GetString("str30020", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str30021() As String
        Get
            Return ResourceManager.GetString("str30021", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str30022() As String
        Get
            Return ResourceManager.GetString("str30022", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str30023() As String
        Get
            Return ResourceManager.GetString("str30023", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str30024() As String
        Get
            Return ResourceManager.GetString("str30024", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str30025() As String
        Get
            Return ResourceManager.GetString("str30025", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str30026() As String
        Get
            Return ResourceManager.GetString("str30026", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str30027() As String
        Get
            Return ResourceManager.GetString("str30027", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str30028() As String
        Get
            Return ResourceManager.GetString("str30028", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str30029() As String
        Get
            Return ResourceManager.GetString("str30029", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str3003() As String
        Get
            Return ResourceManager.GetString("str3003", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str30030() As String
        Get
            Return ResourceManager.GetString("str30030", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str30031() As String
        Get
            Return ResourceManager.GetString("str30031", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str30032() As String
        Get
            Return ResourceManager.GetString("str30032", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str30033() As String
        Get
            Return ResourceManager.GetString("str30033", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str30034() As String
        Get
            Return ResourceManager.GetString("str30034", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str30035() As String
        Get
            Return ResourceManager.GetString("str30035", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str30036() As String
        Get
            Return ResourceManager.GetString("str30036", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str30037() As String
        Get
            Return ResourceManager.GetString("str30037", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str30038() As String
        Get
            Return ResourceManager.GetString("str30038", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str30039() As String
        Get
            Return ResourceManager.GetString("str30039", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str3004() As String
        Get
            Return ResourceManager.GetString("str3004", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str30040() As String
        Get
            Return ResourceManager.GetString("str30040", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str30041() As String
        Get
            Return ResourceManager.GetString("str30041", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str30042() As String
        Get
            Return ResourceManager.GetString("str30042", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str30043() As String
        Get
            Return ResourceManager.GetString("str30043", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str30044() As String
        Get
            Return ResourceManager.GetString("str30044", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str30045() As String
        Get
            Return ResourceManager.GetString("str30045", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str30046() As String
        Get
            Return ResourceManager.GetString("str30046", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str30047() As String
        Get
            Return ResourceManager.GetString("str30047", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str30048() As String
        Get
            Return ResourceManager.GetString("str30048", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str30049() As String
        Get
            Return ResourceManager.GetString("str30049", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str30050() As String
        Get
            Return ResourceManager.GetString("str30050", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str30051() As String
        Get
            Return ResourceManager.GetString("str30051", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str30052() As String
        Get
            Return ResourceManager.GetString("str30052", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str30053() As String
        Get
            Return ResourceManager.GetString("str30053", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str30054() As String
        Get
            Return ResourceManager.GetString("str30054", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str30055() As String
        Get
            Return ResourceManager.GetString("str30055", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str30056() As String
        Get
            Return ResourceManager.GetString("str30056", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str30057() As String
        Get
            Return ResourceManager.GetString("str30057", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str30058() As String
        Get
            Return ResourceManager.GetString("str30058", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str30059() As String
        Get
            Return ResourceManager.GetString("str30059", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str30060() As String
        Get
            Return ResourceManager.GetString("str30060", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str30061() As String
        Get
            Return ResourceManager.GetString("str30061", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str30062() As String
        Get
            Return ResourceManager.GetString("str30062", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str30063() As String
        Get
            Return ResourceManager.GetString("str30063", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str30064() As String
        Get
            Return ResourceManager.GetString("str30064", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str30065() As String
        Get
            Return ResourceManager.GetString("str30065", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str30066() As String
        Get
            Return ResourceManager.GetString("str30066", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str30067() As String
        Get
            Return ResourceManager.GetString("str30067", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str30068() As String
        Get
            Return ResourceManager.GetString("str30068", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str30069() As String
        Get
            Return ResourceManager.GetString("str30069", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str30070() As String
        Get
            Return ResourceManager.GetString("str30070", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str30071() As String
        Get
            Return ResourceManager.GetString("str30071", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str30072() As String
        Get
            Return ResourceManager.GetString("str30072", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str30073() As String
        Get
            Return ResourceManager.GetString("str30073", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str30074() As String
        Get
            Return ResourceManager.GetString("str30074", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str30075() As String
        Get
            Return ResourceManager.GetString("str30075", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str30076() As String
        Get
            Return ResourceManager.GetString("str30076", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str30077() As String
        Get
            Return ResourceManager.GetString("str30077", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str30078() As String
        Get
            Return ResourceManager.GetString("str30078", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str30079() As String
        Get
            Return ResourceManager.GetString("str30079", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str30080() As String
        Get
            Return ResourceManager.GetString("str30080", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str30081() As String
        Get
            Return ResourceManager.GetString("str30081", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str30082() As String
        Get
            Return ResourceManager.GetString("str30082", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str30083() As String
        Get
            Return ResourceManager.GetString("str30083", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str30084() As String
        Get
            Return ResourceManager.GetString("str30084", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str30085() As String
        Get
            Return ResourceManager.GetString("str30085", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str30086() As String
        Get
            Return ResourceManager.GetString("str30086", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str30087() As String
        Get
            Return ResourceManager.GetString("str30087", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str30088() As String
        Get
            Return ResourceManager.GetString("str30088", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str30089() As String
        Get
            Return ResourceManager.GetString("str30089", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str30090() As String
        Get
            Return ResourceManager.GetString("str30090", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str30091() As String
        Get
            Return ResourceManager.GetString("str30091", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str30092() As String
        Get
            Return ResourceManager.GetString("str30092", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str30093() As String
        Get
            Return ResourceManager.GetString("str30093", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str30094() As String
        Get
            Return ResourceManager.GetString("str30094", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str30095() As String
        Get
            Return ResourceManager.GetString("str30095", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str30096() As String
        Get
            Return ResourceManager.GetString("str30096", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str30097() As String
        Get
            Return ResourceManager.GetString("str30097", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str30098() As String
        Get
            Return ResourceManager.GetString("str30098", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str30099() As String
        Get
            Return ResourceManager.GetString("str30099", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str30100() As String
        Get
            Return ResourceManager.GetString("str30100", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str30101() As String
        Get
            Return ResourceManager.GetString("str30101", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str30102() As String
        Get
            Return ResourceManager.GetString("str30102", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str30103() As String
        Get
            Return ResourceManager.GetString("str30103", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str30104() As String
        Get
            Return ResourceManager.GetString("str30104", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str30105() As String
        Get
            Return ResourceManager.GetString("str30105", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str30106() As String
        Get
            Return ResourceManager.GetString("str30106", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str30107() As String
        Get
            Return ResourceManager.GetString("str30107", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str30108() As String
        Get
            Return ResourceManager.GetString("str30108", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str30109() As String
        Get
            Return ResourceManager.GetString("str30109", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str30110() As String
        Get
            Return ResourceManager.GetString("str30110", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str30111() As String
        Get
            Return ResourceManager.GetString("str30111", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str30112() As String
        Get
            Return ResourceManager.GetString("str30112", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str30113() As String
        Get
            Return ResourceManager.GetString("str30113", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str30114() As String
        Get
            Return ResourceManager.GetString("str30114", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str30115() As String
        Get
            Return ResourceManager.GetString("str30115", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str30116() As String
        Get
            Return ResourceManager.GetString("str30116", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str30117() As String
        Get
            Return ResourceManager.GetString("str30117", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str30118() As String
        Get
            Return ResourceManager.GetString("str30118", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str30119() As String
        Get
            Return ResourceManager.GetString("str30119", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str30120() As String
        Get
            Return ResourceManager.GetString("str30120", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str30121() As String
        Get
            Return ResourceManager.GetString("str30121", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str30122() As String
        Get
            Return ResourceManager.GetString("str30122", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str30123() As String
        Get
            Return ResourceManager.GetString("str30123", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str30124() As String
        Get
            Return ResourceManager.GetString("str30124", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str30125() As String
        Get
            Return ResourceManager.GetString("str30125", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str30126() As String
        Get
            Return ResourceManager.GetString("str30126", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str30127() As String
        Get
            Return ResourceManager.GetString("str30127", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str30128() As String
        Get
            Return ResourceManager.GetString("str30128", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str30129() As String
        Get
            Return ResourceManager.GetString("str30129", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str30130() As String
        Get
            Return ResourceManager.GetString("str30130", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str30131() As String
        Get
            Return ResourceManager.GetString("str30131", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str30132() As String
        Get
            Return ResourceManager.GetString("str30132", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str30133() As String
        Get
            Return ResourceManager.GetString("str30133", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str30134() As String
        Get
            Return ResourceManager.GetString("str30134", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str30135() As String
        Get
            Return ResourceManager.GetString("str30135", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str30136() As String
        Get
            Return ResourceManager.GetString("str30136", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str30137() As String
        Get
            Return ResourceManager.GetString("str30137", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str30138() As String
        Get
            Return ResourceManager.GetString("str30138", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str30139() As String
        Get
            Return ResourceManager.GetString("str30139", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str30140() As String
        Get
            Return ResourceManager.GetString("str30140", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str30141() As String
        Get
            Return ResourceManager.GetString("str30141", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str30142() As String
        Get
            Return ResourceManager.GetString("str30142", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str30143() As String
        Get
            Return ResourceManager.GetString("str30143", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str30144() As String
        Get
            Return ResourceManager.GetString("str30144", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str30145() As String
        Get
            Return ResourceManager.GetString("str30145", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str30146() As String
        Get
            Return ResourceManager.GetString("str30146", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str30147() As String
        Get
            Return ResourceManager.GetString("str30147", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str30148() As String
        Get
            Return ResourceManager.GetString("str30148", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str30149() As String
        Get
            Return ResourceManager.GetString("str30149", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str30150() As String
        Get
            Return ResourceManager.GetString("str30150", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str30151() As String
        Get
            Return ResourceManager.GetString("str30151", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str30152() As String
        Get
            Return ResourceManager.GetString("str30152", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str30153() As String
        Get
            Return ResourceManager.GetString("str30153", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str30154() As String
        Get
            Return ResourceManager.GetString("str30154", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str30155() As String
        Get
            Return ResourceManager.GetString("str30155", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str30156() As String
        Get
            Return ResourceManager.GetString("str30156", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str30157() As String
        Get
            Return ResourceManager.GetString("str30157", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str30158() As String
        Get
            Return ResourceManager.GetString("str30158", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str30159() As String
        Get
            Return ResourceManager.GetString("str30159", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str30160() As String
        Get
            Return ResourceManager.GetString("str30160", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str30161() As String
        Get
            Return ResourceManager.GetString("str30161", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str30162() As String
        Get
            Return ResourceManager.GetString("str30162", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str30163() As String
        Get
            Return ResourceManager.GetString("str30163", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str30164() As String
        Get
            Return ResourceManager.GetString("str30164", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str30165() As String
        Get
            Return ResourceManager.GetString("str30165", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str30166() As String
        Get
            Return ResourceManager.GetString("str30166", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str30167() As String
        Get
            Return ResourceManager.GetString("str30167", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str30168() As String
        Get
            Return ResourceManager.GetString("str30168", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str30169() As String
        Get
            Return ResourceManager.GetString("str30169", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str30170() As String
        Get
            Return ResourceManager.GetString("str30170", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str30171() As String
        Get
            Return ResourceManager.GetString("str30171", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str30172() As String
        Get
            Return ResourceManager.GetString("str30172", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str30173() As String
        Get
            Return ResourceManager.GetString("str30173", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str30174() As String
        Get
            Return ResourceManager.GetString("str30174", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str30175() As String
        Get
            Return ResourceManager.GetString("str30175", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str30176() As String
        Get
            Return ResourceManager.GetString("str30176", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str30177() As String
        Get
            Return ResourceManager.GetString("str30177", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str30178() As String
        Get
            Return ResourceManager.GetString("str30178", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str30179() As String
        Get
            Return ResourceManager.GetString("str30179", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str30180() As String
        Get
            Return ResourceManager.GetString("str30180", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str30181() As String
        Get
            Return ResourceManager.GetString("str30181", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str30182() As String
        Get
            Return ResourceManager.GetString("str30182", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str30183() As String
        Get
            Return ResourceManager.GetString("str30183", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str30184() As String
        Get
            Return ResourceManager.GetString("str30184", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str30185() As String
        Get
            Return ResourceManager.GetString("str30185", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str30186() As String
        Get
            Return ResourceManager.GetString("str30186", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str30187() As String
        Get
            Return ResourceManager.GetString("str30187", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str30188() As String
        Get
            Return ResourceManager.GetString("str30188", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str30189() As String
        Get
            Return ResourceManager.GetString("str30189", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str30190() As String
        Get
            Return ResourceManager.GetString("str30190", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str30191() As String
        Get
            Return ResourceManager.GetString("str30191", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str30192() As String
        Get
            Return ResourceManager.GetString("str30192", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str30193() As String
        Get
            Return ResourceManager.GetString("str30193", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str30194() As String
        Get
            Return ResourceManager.GetString("str30194", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str30195() As String
        Get
            Return ResourceManager.GetString("str30195", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str30196() As String
        Get
            Return ResourceManager.GetString("str30196", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str30197() As String
        Get
            Return ResourceManager.GetString("str30197", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str30198() As String
        Get
            Return ResourceManager.GetString("str30198", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str30199() As String
        Get
            Return ResourceManager.GetString("str30199", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str30200() As String
        Get
            Return ResourceManager.GetString("str30200", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str30201() As String
        Get
            Return ResourceManager.GetString("str30201", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str30202() As String
        Get
            Return ResourceManager.GetString("str30202", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str30203() As String
        Get
            Return ResourceManager.GetString("str30203", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str30204() As String
        Get
            Return ResourceManager.GetString("str30204", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str30205() As String
        Get
            Return ResourceManager.GetString("str30205", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str30206() As String
        Get
            Return ResourceManager.GetString("str30206", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str30207() As String
        Get
            Return ResourceManager.GetString("str30207", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str30208() As String
        Get
            Return ResourceManager.GetString("str30208", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str30209() As String
        Get
            Return ResourceManager.GetString("str30209", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str30210() As String
        Get
            Return ResourceManager.GetString("str30210", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str30211() As String
        Get
            Return ResourceManager.GetString("str30211", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str30212() As String
        Get
            Return ResourceManager.GetString("str30212", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str30213() As String
        Get
            Return ResourceManager.GetString("str30213", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str30214() As String
        Get
            Return ResourceManager.GetString("str30214", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str30215() As String
        Get
            Return ResourceManager.GetString("str30215", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str30216() As String
        Get
            Return ResourceManager.GetString("str30216", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str30217() As String
        Get
            Return ResourceManager.GetString("str30217", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str30218() As String
        Get
            Return ResourceManager.GetString("str30218", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str30219() As String
        Get
            Return ResourceManager.GetString("str30219", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str30220() As String
        Get
            Return ResourceManager.GetString("str30220", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str30221() As String
        Get
            Return ResourceManager.GetString("str30221", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str30222() As String
        Get
            Return ResourceManager.GetString("str30222", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str30223() As String
        Get
            Return ResourceManager.GetString("str30223", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str30224() As String
        Get
            Return ResourceManager.GetString("str30224", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str30225() As String
        Get
            Return ResourceManager.GetString("str30225", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str30226() As String
        Get
            Return ResourceManager.GetString("str30226", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str30227() As String
        Get
            Return ResourceManager.GetString("str30227", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str30228() As String
        Get
            Return ResourceManager.GetString("str30228", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str30229() As String
        Get
            Return ResourceManager.GetString("str30229", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str30230() As String
        Get
            Return ResourceManager.GetString("str30230", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str30231() As String
        Get
            Return ResourceManager.GetString("str30231", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str30232() As String
        Get
            Return ResourceManager.GetString("str30232", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str30233() As String
        Get
            Return ResourceManager.GetString("str30233", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str30234() As String
        Get
            Return ResourceManager.GetString("str30234", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str30235() As String
        Get
            Return ResourceManager.GetString("str30235", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str30236() As String
        Get
            Return ResourceManager.GetString("str30236", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str30237() As String
        Get
            Return ResourceManager.GetString("str30237", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str30238() As String
        Get
            Return ResourceManager.GetString("str30238", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str30239() As String
        Get
            Return ResourceManager.GetString("str30239", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str30240() As String
        Get
            Return ResourceManager.GetString("str30240", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str30241() As String
        Get
            Return ResourceManager.GetString("str30241", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str30242() As String
        Get
            Return ResourceManager.GetString("str30242", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str30243() As String
        Get
            Return ResourceManager.GetString("str30243", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str30244() As String
        Get
            Return ResourceManager.GetString("str30244", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str30245() As String
        Get
            Return ResourceManager.GetString("str30245", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str30246() As String
        Get
            Return ResourceManager.GetString("str30246", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str30247() As String
        Get
            Return ResourceManager.GetString("str30247", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str30248() As String
        Get
            Return ResourceManager.GetString("str30248", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str30249() As String
        Get
            Return ResourceManager.GetString("str30249", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str30250() As String
        Get
            Return ResourceManager.GetString("str30250", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str30251() As String
        Get
            Return ResourceManager.GetString("str30251", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str30252() As String
        Get
            Return ResourceManager.GetString("str30252", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str30253() As String
        Get
            Return ResourceManager.GetString("str30253", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str31() As String
        Get
            Return ResourceManager.GetString("str31", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str31001() As String
        Get
            Return ResourceManager.GetString("str31001", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str31002() As String
        Get
            Return ResourceManager.GetString("str31002", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str31003() As String
        Get
            Return ResourceManager.GetString("str31003", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str31004() As String
        Get
            Return ResourceManager.GetString("str31004", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str31005() As String
        Get
            Return ResourceManager.GetString("str31005", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str31006() As String
        Get
            Return ResourceManager.GetString("str31006", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str31007() As String
        Get
            Return ResourceManager.GetString("str31007", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str31008() As String
        Get
            Return ResourceManager.GetString("str31008", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str31009() As String
        Get
            Return ResourceManager.GetString("str31009", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str31010() As String
        Get
            Return ResourceManager.GetString("str31010", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str31011() As String
        Get
            Return ResourceManager.GetString("str31011", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str31012() As String
        Get
            Return ResourceManager.GetString("str31012", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str31013() As String
        Get
            Return ResourceManager.GetString("str31013", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str31014() As String
        Get
            Return ResourceManager.GetString("str31014", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str31015() As String
        Get
            Return ResourceManager.GetString("str31015", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str31016() As String
        Get
            Return ResourceManager.GetString("str31016", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str31017() As String
        Get
            Return ResourceManager.GetString("str31017", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str31018() As String
        Get
            Return ResourceManager.GetString("str31018", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str31019() As String
        Get
            Return ResourceManager.GetString("str31019", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str31020() As String
        Get
            Return ResourceManager.GetString("str31020", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str31021() As String
        Get
            Return ResourceManager.GetString("str31021", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str31022() As String
        Get
            Return ResourceManager.GetString("str31022", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str31023() As String
        Get
            Return ResourceManager.GetString("str31023", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str31024() As String
        Get
            Return ResourceManager.GetString("str31024", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str31025() As String
        Get
            Return ResourceManager.GetString("str31025", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str31026() As String
        Get
            Return ResourceManager.GetString("str31026", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str31027() As String
        Get
            Return ResourceManager.GetString("str31027", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str31028() As String
        Get
            Return ResourceManager.GetString("str31028", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str31029() As String
        Get
            Return ResourceManager.GetString("str31029", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str31030() As String
        Get
            Return ResourceManager.GetString("str31030", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str31031() As String
        Get
            Return ResourceManager.GetString("str31031", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str31032() As String
        Get
            Return ResourceManager.GetString("str31032", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str31033() As String
        Get
            Return ResourceManager.GetString("str31033", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str31034() As String
        Get
            Return ResourceManager.GetString("str31034", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str31035() As String
        Get
            Return ResourceManager.GetString("str31035", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str31036() As String
        Get
            Return ResourceManager.GetString("str31036", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str31037() As String
        Get
            Return ResourceManager.GetString("str31037", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str31038() As String
        Get
            Return ResourceManager.GetString("str31038", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str31039() As String
        Get
            Return ResourceManager.GetString("str31039", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str31040() As String
        Get
            Return ResourceManager.GetString("str31040", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str31041() As String
        Get
            Return ResourceManager.GetString("str31041", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str31042() As String
        Get
            Return ResourceManager.GetString("str31042", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str31043() As String
        Get
            Return ResourceManager.GetString("str31043", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str31044() As String
        Get
            Return ResourceManager.GetString("str31044", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str31045() As String
        Get
            Return ResourceManager.GetString("str31045", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str31046() As String
        Get
            Return ResourceManager.GetString("str31046", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str31047() As String
        Get
            Return ResourceManager.GetString("str31047", resourceCulture)
        End Get
    End Property
End Class
