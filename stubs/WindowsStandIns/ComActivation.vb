' Stand-in for COM activation (CreateObject), which Mono lacks. It makes a class of the running
' program whose ProgId attribute, or whose full name, fits the name asked for; the program's
' stand-ins carry the ProgIds of the components they replace. Being in the global namespace, it
' is found before Microsoft.VisualBasic.Interaction.CreateObject.
Imports System.Reflection
Imports System.Runtime.InteropServices

Public Module ComActivation
    Public Function CreateObject(ByVal ProgId As String, Optional ByVal ServerName As String = "") As Object
        For Each Asm As Assembly In ProgramAssemblies()
            Dim Types() As Type
            Try
                Types = Asm.GetTypes()
            Catch ex As ReflectionTypeLoadException
                Types = ex.Types.Where(Function(t) t IsNot Nothing).ToArray()
            End Try
            For Each T As Type In Types
                If T.IsClass AndAlso Not T.IsAbstract Then
                    Dim Attr As ProgIdAttribute = T.GetCustomAttribute(Of ProgIdAttribute)()
                    If (Attr IsNot Nothing AndAlso String.Equals(Attr.Value, ProgId, StringComparison.OrdinalIgnoreCase)) OrElse
                       String.Equals(T.FullName, ProgId, StringComparison.OrdinalIgnoreCase) Then
                        Return Activator.CreateInstance(T)
                    End If
                End If
            Next
        Next
        Throw New Exception("Cannot create ActiveX component.")
    End Function

    ' The loaded assemblies and every other one beside the program.
    Private Function ProgramAssemblies() As IEnumerable(Of Assembly)
        Dim Loaded As New List(Of Assembly)(AppDomain.CurrentDomain.GetAssemblies())
        For Each Dll As String In Directory.GetFiles(AppDomain.CurrentDomain.BaseDirectory, "*.dll")
            Try
                Dim Name As AssemblyName = AssemblyName.GetAssemblyName(Dll)
                If Not Loaded.Any(Function(a) a.GetName().Name = Name.Name) Then Loaded.Add(Assembly.Load(Name))
            Catch ex As Exception
            End Try
        Next
        Return Loaded
    End Function
End Module
