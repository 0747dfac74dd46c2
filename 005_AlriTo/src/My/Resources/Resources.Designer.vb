Option Strict On
Option Explicit On

Imports System

Namespace My.Resources
    
    '''<summary>
    '''  Eine stark typisierte Ressourcenklasse zum Suchen von lokalisierten Zeichenfolgen usw.
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "4.0.0.0"),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.Microsoft.VisualBasic.HideModuleNameAttribute()>  _
    Partial Friend Module Resources
        
        Private resourceMan As Global.System.Resources.ResourceManager
        
        Private resourceCulture As Global.System.Globalization.CultureInfo
        
        '''<summary>
        '''  Gibt die zwischengespeicherte ResourceManager-Instanz zurück, die von dieser Klasse verwendet wird.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("AlriTo.Resources", GetType(Resources).Assembly)
                    resourceMan = temp
                End If
                Return resourceMan
            End Get
        End Property
        
        '''<summary>
        '''  Überschreibt die CurrentUICulture-Eigenschaft des aktuellen Threads für alle
        '''  Ressourcenzuordnungen, die diese stark typisierte Ressourcenklasse verwenden.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Friend Property Culture() As Global.System.Globalization.CultureInfo
            Get
                Return resourceCulture
            End Get
            Set
                resourceCulture = value
            End Set
        End Property
        
        Friend ReadOnly Property dragdrop() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("DragDrop96x96", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property FileOpen() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("FileOpen", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property MailToFile() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("MailToFile", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property Refresh() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Refresh", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property str1() As String
            Get
                Return ResourceManager.GetString("str1", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str10() As String
            Get
                Return ResourceManager.GetString("str10", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str100() As String
            Get
                Return ResourceManager.GetString("str100", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str10001() As String
            Get
                Return ResourceManager.GetString("str10001", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str10002() As String
            Get
                Return ResourceManager.GetString("str10002", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str10003() As String
            Get
                Return ResourceManager.GetString("str10003", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str10004() As String
            Get
                Return ResourceManager.GetString("str10004", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str10005() As String
            Get
                Return ResourceManager.GetString("str10005", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str10006() As String
            Get
                Return ResourceManager.GetString("str10006", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str10007() As String
            Get
                Return ResourceManager.GetString("str10007", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str10008() As String
            Get
                Return ResourceManager.GetString("str10008", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str10009() As String
            Get
                Return ResourceManager.GetString("str10009", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str1001() As String
            Get
                Return ResourceManager.GetString("str1001", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str10010() As String
            Get
                Return ResourceManager.GetString("str10010", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str10011() As String
            Get
                Return ResourceManager.GetString("str10011", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str10012() As String
            Get
                Return ResourceManager.GetString("str10012", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str10013() As String
            Get
                Return ResourceManager.GetString("str10013", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str10014() As String
            Get
                Return ResourceManager.GetString("str10014", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str10015() As String
            Get
                Return ResourceManager.GetString("str10015", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str10016() As String
            Get
                Return ResourceManager.GetString("str10016", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str10017() As String
            Get
                Return ResourceManager.GetString("str10017", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str10018() As String
            Get
                Return ResourceManager.GetString("str10018", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str10019() As String
            Get
                Return ResourceManager.GetString("str10019", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str1002() As String
            Get
                Return ResourceManager.GetString("str1002", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str10020() As String
            Get
                Return ResourceManager.GetString("str10020", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str10021() As String
            Get
                Return ResourceManager.GetString("str10021", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str10022() As String
            Get
                Return ResourceManager.GetString("str10022", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str10023() As String
            Get
                Return ResourceManager.GetString("str10023", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str10024() As String
            Get
                Return ResourceManager.GetString("str10024", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str10025() As String
            Get
                Return ResourceManager.GetString("str10025", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str10026() As String
            Get
                Return ResourceManager.GetString("str10026", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str10027() As String
            Get
                Return ResourceManager.GetString("str10027", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str10028() As String
            Get
                Return ResourceManager.GetString("str10028", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str10029() As String
            Get
                Return ResourceManager.GetString("str10029", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str1003() As String
            Get
                Return ResourceManager.GetString("str1003", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str10030() As String
            Get
                Return ResourceManager.GetString("str10030", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str10031() As String
            Get
                Return ResourceManager.GetString("str10031", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str10032() As String
            Get
                Return ResourceManager.GetString("str10032", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str10033() As String
            Get
                Return ResourceManager.GetString("str10033", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str10034() As String
            Get
                Return ResourceManager.GetString("str10034", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str10035() As String
            Get
                Return ResourceManager.GetString("str10035", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str10036() As String
            Get
                Return ResourceManager.GetString("str10036", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str10037() As String
            Get
                Return ResourceManager.GetString("str10037", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str10038() As String
            Get
                Return ResourceManager.GetString("str10038", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str10039() As String
            Get
                Return ResourceManager.GetString("str10039", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str1004() As String
            Get
                Return ResourceManager.GetString("str1004", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str10040() As String
            Get
                Return ResourceManager.GetString("str10040", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str10041() As String
            Get
                Return ResourceManager.GetString("str10041", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str10042() As String
            Get
                Return ResourceManager.GetString("str10042", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str10043() As String
            Get
                Return ResourceManager.GetString("str10043", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str10044() As String
            Get
                Return ResourceManager.GetString("str10044", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str10045() As String
            Get
                Return ResourceManager.GetString("str10045", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str10046() As String
            Get
                Return ResourceManager.GetString("str10046", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str10047() As String
            Get
                Return ResourceManager.GetString("str10047", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str10048() As String
            Get
                Return ResourceManager.GetString("str10048", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str10049() As String
            Get
                Return ResourceManager.GetString("str10049", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str1005() As String
            Get
                Return ResourceManager.GetString("str1005", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str10050() As String
            Get
                Return ResourceManager.GetString("str10050", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str10051() As String
            Get
                Return ResourceManager.GetString("str10051", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str10052() As String
            Get
                Return ResourceManager.GetString("str10052", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str10053() As String
            Get
                Return ResourceManager.GetString("str10053", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str10054() As String
            Get
                Return ResourceManager.GetString("str10054", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str10055() As String
            Get
                Return ResourceManager.GetString("str10055", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str10056() As String
            Get
                Return ResourceManager.GetString("str10056", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str10057() As String
            Get
                Return ResourceManager.GetString("str10057", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str10058() As String
            Get
                Return ResourceManager.GetString("str10058", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str10059() As String
            Get
                Return ResourceManager.GetString("str10059", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str1006() As String
            Get
                Return ResourceManager.GetString("str1006", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str10060() As String
            Get
                Return ResourceManager.GetString("str10060", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str10061() As String
            Get
                Return ResourceManager.GetString("str10061", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str10062() As String
            Get
                Return ResourceManager.GetString("str10062", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str10063() As String
            Get
                Return ResourceManager.GetString("str10063", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str10064() As String
            Get
                Return ResourceManager.GetString("str10064", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str10065() As String
            Get
                Return ResourceManager.GetString("str10065", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str10066() As String
            Get
                Return ResourceManager.GetString("str10066", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str10067() As String
            Get
                Return ResourceManager.GetString("str10067", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str10068() As String
            Get
                Return ResourceManager.GetString("str10068", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str10069() As String
            Get
                Return ResourceManager.GetString("str10069", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str1007() As String
            Get
                Return ResourceManager.GetString("str1007", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str10070() As String
            Get
                Return ResourceManager.GetString("str10070", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str10071() As String
            Get
                Return ResourceManager.GetString("str10071", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str10072() As String
            Get
                Return ResourceManager.GetString("str10072", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str10073() As String
            Get
                Return ResourceManager.GetString("str10073", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str10074() As String
            Get
                Return ResourceManager.GetString("str10074", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str10075() As String
            Get
                Return ResourceManager.GetString("str10075", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str10076() As String
            Get
                Return ResourceManager.GetString("str10076", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str10077() As String
            Get
                Return ResourceManager.GetString("str10077", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str10078() As String
            Get
                Return ResourceManager.GetString("str10078", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str10079() As String
            Get
                Return ResourceManager.GetString("str10079", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str1008() As String
            Get
                Return ResourceManager.GetString("str1008", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str10080() As String
            Get
                Return ResourceManager.GetString("str10080", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str10081() As String
            Get
                Return ResourceManager.GetString("str10081", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str10082() As String
            Get
                Return ResourceManager.GetString("str10082", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str10083() As String
            Get
                Return ResourceManager.GetString("str10083", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str10084() As String
            Get
                Return ResourceManager.GetString("str10084", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str10085() As String
            Get
                Return ResourceManager.GetString("str10085", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str10086() As String
            Get
                Return ResourceManager.GetString("str10086", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str10087() As String
            Get
                Return ResourceManager.GetString("str10087", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str10088() As String
            Get
                Return ResourceManager.GetString("str10088", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str10089() As String
            Get
                Return ResourceManager.GetString("str10089", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str1009() As String
            Get
                Return ResourceManager.GetString("str1009", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str10090() As String
            Get
                Return ResourceManager.GetString("str10090", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str10091() As String
            Get
                Return ResourceManager.GetString("str10091", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str10092() As String
            Get
                Return ResourceManager.GetString("str10092", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str10093() As String
            Get
                Return ResourceManager.GetString("str10093", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str10094() As String
            Get
                Return ResourceManager.GetString("str10094", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str10095() As String
            Get
                Return ResourceManager.GetString("str10095", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str10096() As String
            Get
                Return ResourceManager.GetString("str10096", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str10097() As String
            Get
                Return ResourceManager.GetString("str10097", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str10098() As String
            Get
                Return ResourceManager.GetString("str10098", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str10099() As String
            Get
                Return ResourceManager.GetString("str10099", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str101() As String
            Get
                Return ResourceManager.GetString("str101", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str1010() As String
            Get
                Return ResourceManager.GetString("str1010", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str10100() As String
            Get
                Return ResourceManager.GetString("str10100", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str10101() As String
            Get
                Return ResourceManager.GetString("str10101", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str10102() As String
            Get
                Return ResourceManager.GetString("str10102", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str10103() As String
            Get
                Return ResourceManager.GetString("str10103", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str10104() As String
            Get
                Return ResourceManager.GetString("str10104", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str10105() As String
            Get
                Return ResourceManager.GetString("str10105", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str10106() As String
            Get
                Return ResourceManager.GetString("str10106", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str10107() As String
            Get
                Return ResourceManager.GetString("str10107", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str10108() As String
            Get
                Return ResourceManager.GetString("str10108", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str10109() As String
            Get
                Return ResourceManager.GetString("str10109", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str1011() As String
            Get
                Return ResourceManager.GetString("str1011", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str10110() As String
            Get
                Return ResourceManager.GetString("str10110", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str10111() As String
            Get
                Return ResourceManager.GetString("str10111", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str10112() As String
            Get
                Return ResourceManager.GetString("str10112", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str10113() As String
            Get
                Return ResourceManager.GetString("str10113", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str10114() As String
            Get
                Return ResourceManager.GetString("str10114", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str10115() As String
            Get
                Return ResourceManager.GetString("str10115", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str10116() As String
            Get
                Return ResourceManager.GetString("str10116", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str10117() As String
            Get
                Return ResourceManager.GetString("str10117", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str10118() As String
            Get
                Return ResourceManager.GetString("str10118", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str10119() As String
            Get
                Return ResourceManager.GetString("str10119", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str1012() As String
            Get
                Return ResourceManager.GetString("str1012", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str10120() As String
            Get
                Return ResourceManager.GetString("str10120", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str10121() As String
            Get
                Return ResourceManager.GetString("str10121", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str10122() As String
            Get
                Return ResourceManager.GetString("str10122", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str10123() As String
            Get
                Return ResourceManager.GetString("str10123", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str10124() As String
            Get
                Return ResourceManager.GetString("str10124", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str10125() As String
            Get
                Return ResourceManager.GetString("str10125", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str10126() As String
            Get
                Return ResourceManager.GetString("str10126", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str10127() As String
            Get
                Return ResourceManager.GetString("str10127", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str10128() As String
            Get
                Return ResourceManager.GetString("str10128", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str10129() As String
            Get
                Return ResourceManager.GetString("str10129", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str1013() As String
            Get
                Return ResourceManager.GetString("str1013", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str10130() As String
            Get
                Return ResourceManager.GetString("str10130", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str10131() As String
            Get
                Return ResourceManager.GetString("str10131", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str10132() As String
            Get
                Return ResourceManager.GetString("str10132", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str10133() As String
            Get
                Return ResourceManager.GetString("str10133", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str10134() As String
            Get
                Return ResourceManager.GetString("str10134", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str10135() As String
            Get
                Return ResourceManager.GetString("str10135", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str10136() As String
            Get
                Return ResourceManager.GetString("str10136", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str10137() As String
            Get
                Return ResourceManager.GetString("str10137", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str10138() As String
            Get
                Return ResourceManager.GetString("str10138", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str10139() As String
            Get
                Return ResourceManager.GetString("str10139", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str1014() As String
            Get
                Return ResourceManager.GetString("str1014", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str10140() As String
            Get
                Return ResourceManager.GetString("str10140", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str10141() As String
            Get
                Return ResourceManager.GetString("str10141", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str10142() As String
            Get
                Return ResourceManager.GetString("str10142", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str10143() As String
            Get
                Return ResourceManager.GetString("str10143", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str10144() As String
            Get
                Return ResourceManager.GetString("str10144", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str10145() As String
            Get
                Return ResourceManager.GetString("str10145", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str10146() As String
            Get
                Return ResourceManager.GetString("str10146", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str10147() As String
            Get
                Return ResourceManager.GetString("str10147", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str10148() As String
            Get
                Return ResourceManager.GetString("str10148", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str10149() As String
            Get
                Return ResourceManager.GetString("str10149", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str1015() As String
            Get
                Return ResourceManager.GetString("str1015", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str10150() As String
            Get
                Return ResourceManager.GetString("str10150", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str10151() As String
            Get
                Return ResourceManager.GetString("str10151", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str10152() As String
            Get
                Return ResourceManager.GetString("str10152", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str10153() As String
            Get
                Return ResourceManager.GetString("str10153", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str10154() As String
            Get
                Return ResourceManager.GetString("str10154", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str10155() As String
            Get
                Return ResourceManager.GetString("str10155", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str10156() As String
            Get
                Return ResourceManager.GetString("str10156", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str10157() As String
            Get
                Return ResourceManager.GetString("str10157", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str10158() As String
            Get
                Return ResourceManager.GetString("str10158", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str10159() As String
            Get
                Return ResourceManager.GetString("str10159", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str1016() As String
            Get
                Return ResourceManager.GetString("str1016", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str10160() As String
            Get
                Return ResourceManager.GetString("str10160", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str10161() As String
            Get
                Return ResourceManager.GetString("str10161", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str10162() As String
            Get
                Return ResourceManager.GetString("str10162", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str10163() As String
            Get
                Return ResourceManager.GetString("str10163", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str10164() As String
            Get
                Return ResourceManager.GetString("str10164", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str10165() As String
            Get
                Return ResourceManager.GetString("str10165", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str10166() As String
            Get
                Return ResourceManager.GetString("str10166", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str10167() As String
            Get
                Return ResourceManager.GetString("str10167", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str10168() As String
            Get
                Return ResourceManager.GetString("str10168", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str10169() As String
            Get
                Return ResourceManager.GetString("str10169", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str1017() As String
            Get
                Return ResourceManager.GetString("str1017", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str10170() As String
            Get
                Return ResourceManager.GetString("str10170", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str10171() As String
            Get
                Return ResourceManager.GetString("str10171", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str10172() As String
            Get
                Return ResourceManager.GetString("str10172", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str10173() As String
            Get
                Return ResourceManager.GetString("str10173", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str10174() As String
            Get
                Return ResourceManager.GetString("str10174", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str10175() As String
            Get
                Return ResourceManager.GetString("str10175", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str10176() As String
            Get
                Return ResourceManager.GetString("str10176", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str10177() As String
            Get
                Return ResourceManager.GetString("str10177", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str10178() As String
            Get
                Return ResourceManager.GetString("str10178", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str10179() As String
            Get
                Return ResourceManager.GetString("str10179", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str1018() As String
            Get
                Return ResourceManager.GetString("str1018", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str10180() As String
            Get
                Return ResourceManager.GetString("str10180", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str10181() As String
            Get
                Return ResourceManager.GetString("str10181", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str10182() As String
            Get
                Return ResourceManager.GetString("str10182", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str10183() As String
            Get
                Return ResourceManager.GetString("str10183", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str10184() As String
            Get
                Return ResourceManager.GetString("str10184", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str10185() As String
            Get
                Return ResourceManager.GetString("str10185", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str10186() As String
            Get
                Return ResourceManager.GetString("str10186", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str10187() As String
            Get
                Return ResourceManager.GetString("str10187", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str10188() As String
            Get
                Return ResourceManager.GetString("str10188", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str10189() As String
            Get
                Return ResourceManager.GetString("str10189", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str1019() As String
            Get
                Return ResourceManager.GetString("str1019", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str10190() As String
            Get
                Return ResourceManager.GetString("str10190", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str10191() As String
            Get
                Return ResourceManager.GetString("str10191", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str10192() As String
            Get
                Return ResourceManager.GetString("str10192", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str10193() As String
            Get
                Return ResourceManager.GetString("str10193", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str10194() As String
            Get
                Return ResourceManager.GetString("str10194", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str10195() As String
            Get
                Return ResourceManager.GetString("str10195", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str10196() As String
            Get
                Return ResourceManager.GetString("str10196", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str10197() As String
            Get
                Return ResourceManager.GetString("str10197", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str10198() As String
            Get
                Return ResourceManager.GetString("str10198", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str10199() As String
            Get
                Return ResourceManager.GetString("str10199", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str102() As String
            Get
                Return ResourceManager.GetString("str102", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str1020() As String
            Get
                Return ResourceManager.GetString("str1020", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str10200() As String
            Get
                Return ResourceManager.GetString("str10200", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str10201() As String
            Get
                Return ResourceManager.GetString("str10201", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str10202() As String
            Get
                Return ResourceManager.GetString("str10202", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str10203() As String
            Get
                Return ResourceManager.GetString("str10203", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str10204() As String
            Get
                Return ResourceManager.GetString("str10204", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str10205() As String
            Get
                Return ResourceManager.GetString("str10205", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str10206() As String
            Get
                Return ResourceManager.GetString("str10206", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str10207() As String
            Get
                Return ResourceManager.GetString("str10207", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str10208() As String
            Get
                Return ResourceManager.GetString("str10208", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str10209() As String
            Get
                Return ResourceManager.GetString("str10209", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str1021() As String
            Get
                Return ResourceManager.GetString("str1021", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str10210() As String
            Get
                Return ResourceManager.GetString("str10210", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str10211() As String
            Get
                Return ResourceManager.GetString("str10211", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str10212() As String
            Get
                Return ResourceManager.GetString("str10212", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str10213() As String
            Get
                Return ResourceManager.GetString("str10213", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str10214() As String
            Get
                Return ResourceManager.GetString("str10214", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str10215() As String
            Get
                Return ResourceManager.GetString("str10215", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str10216() As String
            Get
                Return ResourceManager.GetString("str10216", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str10217() As String
            Get
                Return ResourceManager.GetString("str10217", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str10218() As String
            Get
                Return ResourceManager.GetString("str10218", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str10219() As String
            Get
                Return ResourceManager.GetString("str10219", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str1022() As String
            Get
                Return ResourceManager.GetString("str1022", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str10220() As String
            Get
                Return ResourceManager.GetString("str10220", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str10221() As String
            Get
                Return ResourceManager.GetString("str10221", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str10222() As String
            Get
                Return ResourceManager.GetString("str10222", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str10223() As String
            Get
                Return ResourceManager.GetString("str10223", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str10224() As String
            Get
                Return ResourceManager.GetString("str10224", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str10225() As String
            Get
                Return ResourceManager.GetString("str10225", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str10226() As String
            Get
                Return ResourceManager.GetString("str10226", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str10227() As String
            Get
                Return ResourceManager.GetString("str10227", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str10228() As String
            Get
                Return ResourceManager.GetString("str10228", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str10229() As String
            Get
                Return ResourceManager.GetString("str10229", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str1023() As String
            Get
                Return ResourceManager.GetString("str1023", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str10230() As String
            Get
                Return ResourceManager.GetString("str10230", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str10231() As String
            Get
                Return ResourceManager.GetString("str10231", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str10232() As String
            Get
                Return ResourceManager.GetString("str10232", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str1024() As String
            Get
                Return ResourceManager.GetString("str1024", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str1025() As String
            Get
                Return ResourceManager.GetString("str1025", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str1026() As String
            Get
                Return ResourceManager.GetString("str1026", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str1027() As String
            Get
                Return ResourceManager.GetString("str1027", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str1028() As String
            Get
                Return ResourceManager.GetString("str1028", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str1029() As String
            Get
                Return ResourceManager.GetString("str1029", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str103() As String
            Get
                Return ResourceManager.GetString("str103", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str1030() As String
            Get
                Return ResourceManager.GetString("str1030", resourceCulture)
            End Get
        End Property
        
    End Module
End Namespace
