Option Strict On
Option Explicit On

Partial Friend Class Resources

    Friend Shared ReadOnly Property str41022() As String
        Get
            Return ResourceManager.GetString("str41022", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str41023() As String
        Get
            Return ResourceManager.GetString("str41023", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str41024() As String
        Get
            Return ResourceManager.GetString("str41024", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str41025() As String
        Get
            Return ResourceManager.GetString("str41025", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str41026() As String
        Get
            Return ResourceManager.GetString("str41026", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str41027() As String
        Get
            Return ResourceManager.GetString("str41027", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str41028() As String
        Get
            Return ResourceManager.GetString("str41028", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str41029() As String
        Get
            Return ResourceManager.GetString("str41029", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str41030() As String
        Get
            Return ResourceManager.GetString("str41030", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str41031() As String
        Get
            Return ResourceManager.GetString("str41031", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str41032() As String
        Get
            Return ResourceManager.GetString("str41032", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str41033() As String
        Get
            Return ResourceManager.GetString("str41033", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str41034() As String
        Get
            Return ResourceManager.GetString("str41034", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str41035() As String
        Get
            Return ResourceManager.GetString("str41035", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str41036() As String
        Get
            Return ResourceManager.GetString("str41036", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str41037() As String
        Get
            Return ResourceManager.GetString("str41037", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str41038() As String
        Get
            Return ResourceManager.GetString("str41038", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str41039() As String
        Get
            Return ResourceManager.GetString("str41039", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str41040() As String
        Get
            Return ResourceManager.GetString("str41040", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str41041() As String
        Get
            Return ResourceManager.GetString("str41041", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str41042() As String
        Get
            Return ResourceManager.GetString("str41042", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str41043() As String
        Get
            Return ResourceManager.GetString("str41043", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str41044() As String
        Get
            Return ResourceManager.GetString("str41044", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str41045() As String
        Get
            Return ResourceManager.GetString("str41045", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str41046() As String
        Get
            Return ResourceManager.GetString("str41046", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str41047() As String
        Get
            Return ResourceManager.GetString("str41047", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str41048() As String
        Get
            Return ResourceManager.GetString("str41048", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str41049() As String
        Get
            Return ResourceManager.GetString("str41049", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str41050() As String
        Get
            Return ResourceManager.GetString("str41050", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str41051() As String
        Get
            Return ResourceManager.GetString("str41051", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str41052() As String
        Get
            Return ResourceManager.GetString("str41052", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str42() As String
        Get
            Return ResourceManager.GetString("str42", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str42001() As String
        Get
            Return ResourceManager.GetString("str42001", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str42002() As String
        Get
            Return ResourceManager.GetString("str42002", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str42003() As String
        Get
            Return ResourceManager.GetString("str42003", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str42004() As String
        Get
            Return ResourceManager.GetString("str42004", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str42005() As String
        Get
            Return ResourceManager.GetString("str42005", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str42006() As String
        Get
            Return ResourceManager.GetString("str42006", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str42007() As String
        Get
            Return ResourceManager.GetString("str42007", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str42008() As String
        Get
            Return ResourceManager.GetString("str42008", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str42009() As String
        Get
            Return ResourceManager.GetString("str42009", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str42010() As String
        Get
            Return ResourceManager.GetString("str42010", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str42011() As String
        Get
            Return ResourceManager.GetString("str42011", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str42012() As String
        Get
            Return ResourceManager.GetString("str42012", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str42013() As String
        Get
            Return ResourceManager.GetString("str42013", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str42014() As String
        Get
            Return ResourceManager.GetString("str42014", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str42015() As String
        Get
            Return ResourceManager.GetString("str42015", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str42016() As String
        Get
            Return ResourceManager.GetString("str42016", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str42017() As String
        Get
            Return ResourceManager.GetString("str42017", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str42018() As String
        Get
            Return ResourceManager.GetString("str42018", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str42019() As String
        Get
            Return ResourceManager.GetString("str42019", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str42020() As String
        Get
            Return ResourceManager.GetString("str42020", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str42021() As String
        Get
            Return ResourceManager.GetString("str42021", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str42022() As String
        Get
            Return ResourceManager.GetString("str42022", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str42023() As String
        Get
            Return ResourceManager.GetString("str42023", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str42024() As String
        Get
            Return ResourceManager.GetString("str42024", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str42025() As String
        Get
            Return ResourceManager.GetString("str42025", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str42026() As String
        Get
            Return ResourceManager.GetString("str42026", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str42027() As String
        Get
            Return ResourceManager.GetString("str42027", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str42028() As String
        Get
            Return ResourceManager.GetString("str42028", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str42029() As String
        Get
            Return ResourceManager.GetString("str42029", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str42030() As String
        Get
            Return ResourceManager.GetString("str42030", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str42031() As String
        Get
            Return ResourceManager.GetString("str42031", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str42032() As String
        Get
            Return ResourceManager.GetString("str42032", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str42033() As String
        Get
            Return ResourceManager.GetString("str42033", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str42034() As String
        Get
            Return ResourceManager.GetString("str42034", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str42035() As String
        Get
            Return ResourceManager.GetString("str42035", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str42036() As String
        Get
            Return ResourceManager.GetString("str42036", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str42037() As String
        Get
            Return ResourceManager.GetString("str42037", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str42038() As String
        Get
            Return ResourceManager.GetString("str42038", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str42039() As String
        Get
            Return ResourceManager.GetString("str42039", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str42040() As String
        Get
            Return ResourceManager.GetString("str42040", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str42041() As String
        Get
            Return ResourceManager.GetString("str42041", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str42042() As String
        Get
            Return ResourceManager.GetString("str42042", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str42043() As String
        Get
            Return ResourceManager.GetString("str42043", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str42044() As String
        Get
            Return ResourceManager.GetString("str42044", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str42045() As String
        Get
            Return ResourceManager.GetString("str42045", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str42046() As String
        Get
            Return ResourceManager.GetString("str42046", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str42047() As String
        Get
            Return ResourceManager.GetString("str42047", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str42048() As String
        Get
            Return ResourceManager.GetString("str42048", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str42049() As String
        Get
            Return ResourceManager.GetString("str42049", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str42050() As String
        Get
            Return ResourceManager.GetString("str42050", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str42051() As String
        Get
            Return ResourceManager.GetString("str42051", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str42052() As String
        Get
            Return ResourceManager.GetString("str42052", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str42053() As String
        Get
            Return ResourceManager.GetString("str42053", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str42054() As String
        Get
            Return ResourceManager.GetString("str42054", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str42055() As String
        Get
            Return ResourceManager.GetString("str42055", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str42056() As String
        Get
            Return ResourceManager.GetString("str42056", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str42057() As String
        Get
            Return ResourceManager.GetString("str42057", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str42058() As String
        Get
            Return ResourceManager.GetString("str42058", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str42059() As String
        Get
            Return ResourceManager.GetString("str42059", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str42060() As String
        Get
            Return ResourceManager.GetString("str42060", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str42061() As String
        Get
            Return ResourceManager.GetString("str42061", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str42062() As String
        Get
            Return ResourceManager.GetString("str42062", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str42063() As String
        Get
            Return ResourceManager.GetString("str42063", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str42064() As String
        Get
            Return ResourceManager.GetString("str42064", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str42065() As String
        Get
            Return ResourceManager.GetString("str42065", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str42066() As String
        Get
            Return ResourceManager.GetString("str42066", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str42067() As String
        Get
            Return ResourceManager.GetString("str42067", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str42068() As String
        Get
            Return ResourceManager.GetString("str42068", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str42069() As String
        Get
            Return ResourceManager.GetString("str42069", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str42070() As String
        Get
            Return ResourceManager.GetString("str42070", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str42071() As String
        Get
            Return ResourceManager.GetString("str42071", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str42072() As String
        Get
            Return ResourceManager.GetString("str42072", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str42073() As String
        Get
            Return ResourceManager.GetString("str42073", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str42074() As String
        Get
            Return ResourceManager.GetString("str42074", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str42075() As String
        Get
            Return ResourceManager.GetString("str42075", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str42076() As String
        Get
            Return ResourceManager.GetString("str42076", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str42077() As String
        Get
            Return ResourceManager.GetString("str42077", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str42078() As String
        Get
            Return ResourceManager.GetString("str42078", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str42079() As String
        Get
            Return ResourceManager.GetString("str42079", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str42080() As String
        Get
            Return ResourceManager.GetString("str42080", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str42081() As String
        Get
            Return ResourceManager.GetString("str42081", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str42082() As String
        Get
            Return ResourceManager.GetString("str42082", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str42083() As String
        Get
            Return ResourceManager.GetString("str42083", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str42084() As String
        Get
            Return ResourceManager.GetString("str42084", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str42085() As String
        Get
            Return ResourceManager.GetString("str42085", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str42086() As String
        Get
            Return ResourceManager.GetString("str42086", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str42087() As String
        Get
            Return ResourceManager.GetString("str42087", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str42088() As String
        Get
            Return ResourceManager.GetString("str42088", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str42089() As String
        Get
            Return ResourceManager.GetString("str42089", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str42090() As String
        Get
            Return ResourceManager.GetString("str42090", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str42091() As String
        Get
            Return ResourceManager.GetString("str42091", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str42092() As String
        Get
            Return ResourceManager.GetString("str42092", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str42093() As String
        Get
            Return ResourceManager.GetString("str42093", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str42094() As String
        Get
            Return ResourceManager.GetString("str42094", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str42095() As String
        Get
            Return ResourceManager.GetString("str42095", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str42096() As String
        Get
            Return ResourceManager.GetString("str42096", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str42097() As String
        Get
            Return ResourceManager.GetString("str42097", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str42098() As String
        Get
            Return ResourceManager.GetString("str42098", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str42099() As String
        Get
            Return ResourceManager.GetString("str42099", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str42100() As String
        Get
            Return ResourceManager.GetString("str42100", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str42101() As String
        Get
            Return ResourceManager.GetString("str42101", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str42102() As String
        Get
            Return ResourceManager.GetString("str42102", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str42103() As String
        Get
            Return ResourceManager.GetString("str42103", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str42201() As String
        Get
            Return ResourceManager.GetString("str42201", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str42202() As String
        Get
            Return ResourceManager.GetString("str42202", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str42203() As String
        Get
            Return ResourceManager.GetString("str42203", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str42204() As String
        Get
            Return ResourceManager.GetString("str42204", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str42205() As String
        Get
            Return ResourceManager.GetString("str42205", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str42206() As String
        Get
            Return ResourceManager.GetString("str42206", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str42207() As String
        Get
            Return ResourceManager.GetString("str42207", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str42208() As String
        Get
            Return ResourceManager.GetString("str42208", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str42254() As String
        Get
            Return ResourceManager.GetString("str42254", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str43() As String
        Get
            Return ResourceManager.GetString("str43", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str43001() As String
        Get
            Return ResourceManager.GetString("str43001", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str43002() As String
        Get
            Return ResourceManager.GetString("str43002", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str43003() As String
        Get
            Return ResourceManager.GetString("str43003", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str43004() As String
        Get
            Return ResourceManager.GetString("str43004", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str44() As String
        Get
            Return ResourceManager.GetString("str44", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str44001() As String
        Get
            Return ResourceManager.GetString("str44001", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str44002() As String
        Get
            Return ResourceManager.GetString("str44002", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str44003() As String
        Get
            Return ResourceManager.GetString("str44003", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str44004() As String
        Get
            Return ResourceManager.GetString("str44004", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str44005() As String
        Get
            Return ResourceManager.GetString("str44005", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str44006() As String
        Get
            Return ResourceManager.GetString("str44006", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str44007() As String
        Get
            Return ResourceManager.GetString("str44007", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str44008() As String
        Get
            Return ResourceManager.GetString("str44008", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str44009() As String
        Get
            Return ResourceManager.GetString("str44009", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str44010() As String
        Get
            Return ResourceManager.GetString("str44010", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str44011() As String
        Get
            Return ResourceManager.GetString("str44011", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str44012() As String
        Get
            Return ResourceManager.GetString("str44012", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str44013() As String
        Get
            Return ResourceManager.GetString("str44013", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str44014() As String
        Get
            Return ResourceManager.GetString("str44014", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str44015() As String
        Get
            Return ResourceManager.GetString("str44015", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str44016() As String
        Get
            Return ResourceManager.GetString("str44016", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str44017() As String
        Get
            Return ResourceManager.GetString("str44017", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str44018() As String
        Get
            Return ResourceManager.GetString("str44018", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str44019() As String
        Get
            Return ResourceManager.GetString("str44019", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str44020() As String
        Get
            Return ResourceManager.GetString("str44020", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str44021() As String
        Get
            Return ResourceManager.GetString("str44021", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str44022() As String
        Get
            Return ResourceManager.GetString("str44022", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str44023() As String
        Get
            Return ResourceManager.GetString("str44023", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str44027() As String
        Get
            Return ResourceManager.GetString("str44027", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str44028() As String
        Get
            Return ResourceManager.GetString("str44028", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str44029() As String
        Get
            Return ResourceManager.GetString("str44029", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str44030() As String
        Get
            Return ResourceManager.GetString("str44030", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str44031() As String
        Get
            Return ResourceManager.GetString("str44031", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str44032() As String
        Get
            Return ResourceManager.GetString("str44032", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str44033() As String
        Get
            Return ResourceManager.GetString("str44033", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str44034() As String
        Get
            Return ResourceManager.GetString("str44034", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str44035() As String
        Get
            Return ResourceManager.GetString("str44035", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str44036() As String
        Get
            Return ResourceManager.GetString("str44036", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str44037() As String
        Get
            Return ResourceManager.GetString("str44037", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str44038() As String
        Get
            Return ResourceManager.GetString("str44038", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str44039() As String
        Get
            Return ResourceManager.GetString("str44039", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str44040() As String
        Get
            Return ResourceManager.GetString("str44040", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str44041() As String
        Get
            Return ResourceManager.GetString("str44041", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str44042() As String
        Get
            Return ResourceManager.GetString("str44042", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str44043() As String
        Get
            Return ResourceManager.GetString("str44043", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str44044() As String
        Get
            Return ResourceManager.GetString("str44044", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str44045() As String
        Get
            Return ResourceManager.GetString("str44045", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str44046() As String
        Get
            Return ResourceManager.GetString("str44046", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str44047() As String
        Get
            Return ResourceManager.GetString("str44047", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str44048() As String
        Get
            Return ResourceManager.GetString("str44048", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str44049() As String
        Get
            Return ResourceManager.GetString("str44049", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str44050() As String
        Get
            Return ResourceManager.GetString("str44050", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str44051() As String
        Get
            Return ResourceManager.GetString("str44051", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str44052() As String
        Get
            Return ResourceManager.GetString("str44052", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str44053() As String
        Get
            Return ResourceManager.GetString("str44053", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str44054() As String
        Get
            Return ResourceManager.GetString("str44054", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str44055() As String
        Get
            Return ResourceManager.GetString("str44055", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str44056() As String
        Get
            Return ResourceManager.GetString("str44056", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str44057() As String
        Get
            Return ResourceManager.GetString("str44057", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str44058() As String
        Get
            Return ResourceManager.GetString("str44058", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str44059() As String
        Get
            Return ResourceManager.GetString("str44059", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str44060() As String
        Get
            Return ResourceManager.GetString("str44060", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str45() As String
        Get
            Return ResourceManager.GetString("str45", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str45001() As String
        Get
            Return ResourceManager.GetString("str45001", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str45002() As String
        Get
            Return ResourceManager.GetString("str45002", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str45003() As String
        Get
            Return ResourceManager.GetString("str45003", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str45004() As String
        Get
            Return ResourceManager.GetString("str45004", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str45005() As String
        Get
            Return ResourceManager.GetString("str45005", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str45006() As String
        Get
            Return ResourceManager.GetString("str45006", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str45007() As String
        Get
            Return ResourceManager.GetString("str45007", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str45008() As String
        Get
            Return ResourceManager.GetString("str45008", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str45009() As String
        Get
            Return ResourceManager.GetString("str45009", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str45010() As String
        Get
            Return ResourceManager.GetString("str45010", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str45011() As String
        Get
            Return ResourceManager.GetString("str45011", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str45012() As String
        Get
            Return ResourceManager.GetString("str45012", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str45013() As String
        Get
            Return ResourceManager.GetString("str45013", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str45014() As String
        Get
            Return ResourceManager.GetString("str45014", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str45015() As String
        Get
            Return ResourceManager.GetString("str45015", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str45016() As String
        Get
            Return ResourceManager.GetString("str45016", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str45017() As String
        Get
            Return ResourceManager.GetString("str45017", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str45018() As String
        Get
            Return ResourceManager.GetString("str45018", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str45019() As String
        Get
            Return ResourceManager.GetString("str45019", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str45020() As String
        Get
            Return ResourceManager.GetString("str45020", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str45021() As String
        Get
            Return ResourceManager.GetString("str45021", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str45022() As String
        Get
            Return ResourceManager.GetString("str45022", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str45023() As String
        Get
            Return ResourceManager.GetString("str45023", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str45024() As String
        Get
            Return ResourceManager.GetString("str45024", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str45025() As String
        Get
            Return ResourceManager.GetString("str45025", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str45026() As String
        Get
            Return ResourceManager.GetString("str45026", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str45027() As String
        Get
            Return ResourceManager.GetString("str45027", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str45028() As String
        Get
            Return ResourceManager.GetString("str45028", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str45029() As String
        Get
            Return ResourceManager.GetString("str45029", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str45030() As String
        Get
            Return ResourceManager.GetString("str45030", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str45031() As String
        Get
            Return ResourceManager.GetString("str45031", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str45032() As String
        Get
            Return ResourceManager.GetString("str45032", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str45033() As String
        Get
            Return ResourceManager.GetString("str45033", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str45034() As String
        Get
            Return ResourceManager.GetString("str45034", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str45035() As String
        Get
            Return ResourceManager.GetString("str45035", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str45036() As String
        Get
            Return ResourceManager.GetString("str45036", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str45037() As String
        Get
            Return ResourceManager.GetString("str45037", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str45038() As String
        Get
            Return ResourceManager.GetString("str45038", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str45039() As String
        Get
            Return ResourceManager.GetString("str45039", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str45040() As String
        Get
            Return ResourceManager.GetString("str45040", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str45041() As String
        Get
            Return ResourceManager.GetString("str45041", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str45042() As String
        Get
            Return ResourceManager.GetString("str45042", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str45043() As String
        Get
            Return ResourceManager.GetString("str45043", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str45044() As String
        Get
            Return ResourceManager.GetString("str45044", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str45045() As String
        Get
            Return ResourceManager.GetString("str45045", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str45046() As String
        Get
            Return ResourceManager.GetString("str45046", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str45047() As String
        Get
            Return ResourceManager.GetString("str45047", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str45048() As String
        Get
            Return ResourceManager.GetString("str45048", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str45049() As String
        Get
            Return ResourceManager.GetString("str45049", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str45050() As String
        Get
            Return ResourceManager.GetString("str45050", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str45051() As String
        Get
            Return ResourceManager.GetString("str45051", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str45052() As String
        Get
            Return ResourceManager.GetString("str45052", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str46() As String
        Get
            Return ResourceManager.GetString("str46", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str47() As String
        Get
            Return ResourceManager.GetString("str47", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str48() As String
        Get
            Return ResourceManager.GetString("str48", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str49() As String
        Get
            Return ResourceManager.GetString("str49", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str5() As String
        Get
            Return ResourceManager.GetString("str5", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str50() As String
        Get
            Return ResourceManager.GetString("str50", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str5001() As String
        Get
            Return ResourceManager.GetString("str5001", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str5002() As String
        Get
            Return ResourceManager.GetString("str5002", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str5003() As String
        Get
            Return ResourceManager.GetString("str5003", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str5004() As String
        Get
            Return ResourceManager.GetString("str5004", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str5005() As String
        Get
            Return ResourceManager.GetString("str5005", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str5006() As String
        Get
            Return ResourceManager.GetString("str5006", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str5007() As String
        Get
            Return ResourceManager.GetString("str5007", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str5008() As String
        Get
            Return ResourceManager.GetString("str5008", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str5009() As String
        Get
            Return ResourceManager.GetString("str5009", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str5010() As String
        Get
            Return ResourceManager.GetString("str5010", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str5011() As String
        Get
            Return ResourceManager.GetString("str5011", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str5012() As String
        Get
            Return ResourceManager.GetString("str5012", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str5013() As String
        Get
            Return ResourceManager.GetString("str5013", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str5014() As String
        Get
            Return ResourceManager.GetString("str5014", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str5015() As String
        Get
            Return ResourceManager.GetString("str5015", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str5016() As String
        Get
            Return ResourceManager.GetString("str5016", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str5017() As String
        Get
            Return ResourceManager.GetString("str5017", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str5018() As String
        Get
            Return ResourceManager.GetString("str5018", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str5019() As String
        Get
            Return ResourceManager.GetString("str5019", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property str5020() As String
        Get
            Return ResourceManager.GetString("str5020", resourceCulture)
        End Get
    End Property
End Class
