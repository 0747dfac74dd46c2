' Backs a dialog form that defines one auto-archive rule: an Outlook folder, whether its
' subfolders are included, a Word rule document, and a schedule of day and time. A caller runs
' Initialize with a header and a documents folder, sets the properties to show an existing rule,
' and shows the form. After it closes, the caller reads Save and then the properties. Changes to
' the folder or document text, the day selection and the time all re-run SetSaveButtonStatus,
' which decides whether Save is enabled. The folder a rule document was last picked from is kept
' in m_WordDocsLastPath and in the "AA_DocsLast" setting, so the file dialogs reopen there.
Option Explicit On

Imports System.IO
Imports Microsoft.Office.Interop

Public Class clsArchiveRule
  Private m_OutlookFolder As String = ""
  Private m_RuleDocName As String = ""
  Private m_RuleDocFolder As String = ""
  Private m_Save As Boolean = False
  ''' <summary>
  ''' Starts from the stored "AA_DocsLast" setting; if that is empty, Initialize replaces it with
  ''' the desktop folder.
  ''' </summary>
  Private m_WordDocsLastPath As String = INIRegistryLib.GetM2FRegINIValue(INIRegistryLib.M2FRegType.MailToFile_SETTINGS, "AA_DocsLast", "")
  ''' <summary>
  ''' The template is expected beside the running program; btnMakeNew_Click checks that the file
  ''' exists before starting Word.
  ''' </summary>
  Private m_WordTemplate As String = M2FLib.GoodPath(AppDomain.CurrentDomain.BaseDirectory, True, "\") & "MailToFile-Archive-Template.dotx"
  Private Const m_Header As String = "MailToFile - Auto Archive Rule"

  ''' <summary>
  ''' Initialize archive rule form
  ''' </summary>
  Public Sub Initialize(FormHeader As String, DocsFolder As String, NewRule As Boolean)
    ' Must run before RuleDocName is set, because that setter builds the displayed path from
    ' m_RuleDocFolder. Save starts False here.
    Try
      Me.Text = FormHeader
      m_RuleDocFolder = DocsFolder
      If m_WordDocsLastPath = "" Then
        m_WordDocsLastPath = System.Environment.GetFolderPath(System.Environment.SpecialFolder.Desktop)
      End If
      m_Save = False
    Catch ex As Exception
      MsgBox("[Initialize] " & ex.Message, MsgBoxStyle.Critical, m_Header)
      m_Save = False
    End Try
  End Sub

  ''' <summary>
  ''' Indicates whether changes should be saved
  ''' </summary>
  ''' <returns></returns>
  ReadOnly Property Save As Boolean
    Get
      ' Becomes True only after btnSave_Click passes AutoArchive.CheckRule. Initialize, Cancel or
      ' closing the form any other way leave it False.
      Return m_Save
    End Get
  End Property

  ''' <summary>
  ''' Get/Set: Outlook folder that gets auto archived
  ''' </summary>
  Property OutlookFolder As String
    Get
      Return m_OutlookFolder
    End Get
    Set(value As String)
      m_OutlookFolder = value
      ' Writing the text box fires txtOutlookFolder_TextChanged, so setting this property also
      ' re-evaluates the Save button.
      txtOutlookFolder.Text = m_OutlookFolder
    End Set
  End Property

  ''' <summary>
  ''' Get/Set include Outlook Subfolders
  ''' </summary>
  Property IncludeSubfolders As Boolean
    Get
      Return chkOutlookSubfolders.Checked
    End Get
    Set(value As Boolean)
      chkOutlookSubfolders.Checked = value
    End Set
  End Property

  ''' <summary>
  ''' Get/Set: Name of rule document
  ''' </summary>
  ''' <returns>Name of rule document</returns>
  Property RuleDocName As String
    Get
      Return m_RuleDocName
    End Get
    Set(value As String)
      m_RuleDocName = value
      ' The text box shows the full path built from m_RuleDocFolder, so the folder must be set
      ' first. The getter still returns only the name.
      txtRuleDoc.Text = M2FLib.GoodPath(m_RuleDocFolder, True, "\") & value
    End Set
  End Property

  ''' <summary>
  ''' Get/Set: Archive rule rule document pathname
  ''' </summary>
  Property RuleDocFolder As String
    Get
      Return m_RuleDocFolder
    End Get
    Set(value As String)
      m_RuleDocFolder = value
    End Set
  End Property

  ''' <summary>
  ''' Get/Set: Scheduled day and time
  ''' </summary>
  Property ScheduledDayTime As String
    Get
      ' Day and time are joined by "@". For example, "Monday" with the picker showing 08:30 gives
      ' "Monday@08:30", while "Always" carries no time and gives "Always@".
      If cboScheduleDays.Text = "Always" Then
        Return cboScheduleDays.Text & "@"
      Else
        Return cboScheduleDays.Text & "@" & dtpTime.Text
      End If
    End Get
    Set(value As String)
      Try
        ' Reverses the getter's format. A value without "@" splits into one element, so dayTime(1)
        ' throws after the day is already set, and the error is only logged.
        Dim dayTime() As String = value.Split(CType("@", Char))
        cboScheduleDays.Text = dayTime(0)
        dtpTime.Text = dayTime(1)
      Catch ex As Exception
        Call PublicValues.LogError(ex.Message, "ScheduledDayTime [SET]")
      End Try
    End Set
  End Property

  ''' <summary>
  ''' Presents a folder selections dialog
  ''' </summary>
  Private Sub btnOutlookFolder_Click(sender As Object, e As EventArgs) Handles btnOutlookFolder.Click
    Try
      ' Whatever the user typed becomes the picker's starting folder. If the picker returns
      ' Nothing, the typed text stays as m_OutlookFolder.
      m_OutlookFolder = txtOutlookFolder.Text.Trim
      Dim rdoFolder As Redemption.RDOFolder = FolderManipulation.RDO_S.PickFolder(m_OutlookFolder, "Select an Outlook folder")
      If rdoFolder IsNot Nothing Then
        m_OutlookFolder = rdoFolder.FolderPath
        txtOutlookFolder.Text = m_OutlookFolder
      End If
    Catch ex As Exception
      MsgBox(ex.Message, MsgBoxStyle.Critical, m_Header)
    End Try
  End Sub

  ''' <summary>
  ''' Cancel adding archive rule
  ''' </summary>
  Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
    m_Save = False
    Me.Close()
  End Sub

  ''' <summary>
  ''' Set status of save button
  ''' </summary>
  Private Sub txtOutlookFolder_TextChanged(sender As Object, e As EventArgs) Handles txtOutlookFolder.TextChanged
    btnSave.Enabled = SetSaveButtonStatus()
  End Sub
  Private Sub txtOutlookFolder_Enter(sender As Object, e As EventArgs) Handles txtOutlookFolder.Enter
    txtOutlookFolder.SelectAll()
  End Sub

  ''' <summary>
  ''' Max rule still complete ? Enable Save button if so
  ''' </summary>
  ''' <returns></returns>
  Private Function SetSaveButtonStatus() As Boolean
    Try
      ' Checks run in form order and move focus to the first incomplete field, so each change
      ' event that calls this can shift focus.
      If txtOutlookFolder.Text.Trim = "" Then
        txtOutlookFolder.Focus()
        Return False
      End If
      If txtRuleDoc.Text = "" Then
        txtRuleDoc.Focus()
        Return False
      End If
      If cboScheduleDays.Text = "" Then
        cboScheduleDays.Focus()
        Return False
      End If
      ' The tooltip offers "00:00" as the way to skip a time, yet that value keeps Save disabled.
      ' "Always" keeps no time, so the check skips it.
      If dtpTime.Text = "00:00" AndAlso cboScheduleDays.Text <> "Always" Then
        dtpTime.Focus()
        Return False
      End If
      Return True
    Catch ex As Exception
      MsgBox(ex.Message, MsgBoxStyle.Critical, m_Header)
      ' Any error counts as incomplete and leaves Save disabled.
      Return False
    End Try
  End Function
  Private Sub cboScheduleDays_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboScheduleDays.SelectedIndexChanged
    btnSave.Enabled = SetSaveButtonStatus()
  End Sub
  Private Sub dtpTime_ValueChanged(sender As Object, e As EventArgs) Handles dtpTime.ValueChanged
    btnSave.Enabled = SetSaveButtonStatus()
  End Sub
  Private Sub txtRuleDoc_TextChanged(sender As Object, e As EventArgs) Handles txtRuleDoc.TextChanged
    btnSave.Enabled = SetSaveButtonStatus()
    ' Open depends only on a document path being present, independent of the other fields.
    btnOpen.Enabled = (Not (txtRuleDoc.Text.Trim = ""))
  End Sub
  Private Sub txtRuleDoc_Enter(sender As Object, e As EventArgs) Handles txtRuleDoc.Enter
    txtRuleDoc.SelectAll()
  End Sub

  ''' <summary>
  ''' Add new rule or edit existing rule
  ''' </summary>
  Private Sub btnSave_Click(sender As Object, e As EventArgs) Handles btnSave.Click
    Try
      Dim sFocusTo As String = ""
      ' CheckRule receives the stored folder and the shown document path. When it fails, it names
      ' the control to focus through sFocusTo, and the form stays open.
      If Not AutoArchive.CheckRule(m_OutlookFolder, txtRuleDoc.Text.Trim, sFocusTo, True) Then
        If sFocusTo = "btnOutlookFolder" Then
          btnOutlookFolder.Focus()
        ElseIf sFocusTo = "btnSelectRuleDoc" Then
          btnSelectRuleDoc.Focus()
        End If
        Exit Sub
      End If
    Catch ex As Exception
      ' A thrown check is logged and treated like a failed one, so Save stays False and the form
      ' stays open.
      Call PublicValues.LogError(ex.Message, "btnSave_Click")
      Exit Sub
    End Try
    ' Reached only when CheckRule returned True.
    m_Save = True
    Me.Close()
  End Sub

  Private Sub btnMakeNew_Click(sender As Object, e As EventArgs) Handles btnMakeNew.Click
    Try
      ' Disabled while Word starts. Finally re-enables it on every path, Exit Try included.
      btnMakeNew.Enabled = False
      If m_WordTemplate = "" Then
        MsgBox("Template not found ! Contact Fabrikam Software", MsgBoxStyle.Critical, m_Header)
        Exit Try
      End If
      If Not (File.Exists(m_WordTemplate)) Then
        MsgBox("Template not found ! Contact Fabrikam Software" & vbCrLf & vbCrLf & m_WordTemplate, MsgBoxStyle.Critical, m_Header)
        Exit Try
      End If
      Dim wrdApp As Word.Application = New Word.Application With {
        .WindowState = Word.WdWindowState.wdWindowStateMaximize,
        .Visible = True
      }
      ' Documents.Add with a .dotx creates a new document based on the template rather than
      ' opening the template itself. AppActivate then brings that window forward by its title.
      Dim wrdTemplate As Word.Document = wrdApp.Documents.Add(m_WordTemplate)
      AppActivate(wrdTemplate.Name & " - " & wrdApp.Caption)
    Catch ex As Exception
      MsgBox(ex.Message, MsgBoxStyle.Critical, m_Header)
    Finally
      btnMakeNew.Enabled = True
    End Try
  End Sub

  Private Sub btnOpenExisting_Click(sender As Object, e As EventArgs) Handles btnOpenExisting.Click
    Try
      btnOpenExisting.Enabled = False
      Dim sFullPathName As String = ""
      Dim sDocFolder As String = ""
      Dim sDocName As String = ""

      Using dlgFileOpen As New Microsoft.WindowsAPICodePack.Dialogs.CommonOpenFileDialog()
        dlgFileOpen.DefaultExtension = "*.docx"
        dlgFileOpen.Filters.Add(New Microsoft.WindowsAPICodePack.Dialogs.CommonFileDialogFilter("Rule Documents", "*.docx"))
        dlgFileOpen.EnsureFileExists = True
        dlgFileOpen.EnsurePathExists = True
        dlgFileOpen.IsFolderPicker = False
        dlgFileOpen.Multiselect = False
        dlgFileOpen.Title = "Select existing Rule Document"
        dlgFileOpen.InitialDirectory = m_WordDocsLastPath
        If dlgFileOpen.ShowDialog(Me.Handle.ToInt32) = Microsoft.WindowsAPICodePack.Dialogs.CommonFileDialogResult.Ok Then
          sFullPathName = dlgFileOpen.FileNames(0)
          ' The folder keeps its trailing backslash: "C:\Rules\Doc.docx" gives "C:\Rules\" and
          ' "Doc.docx".
          sDocFolder = sFullPathName.Substring(0, sFullPathName.LastIndexOf("\") + 1)
          sDocName = sFullPathName.Substring(sFullPathName.LastIndexOf("\") + 1)
          If sDocFolder <> m_WordDocsLastPath Then
            m_WordDocsLastPath = sDocFolder
            INIRegistryLib.SetM2FRegValue(INIRegistryLib.M2FRegType.MailToFile_SETTINGS, "AA_DocsLast", m_WordDocsLastPath, Microsoft.Win32.RegistryValueKind.String)
          End If
        Else
          ' Cancelling leaves without opening anything, and Finally still re-enables the button.
          Exit Sub
        End If
      End Using

      ' Only opens the chosen document for viewing; the rule's own document fields are left
      ' unchanged.
      AutoArchive.OpenRuleDocument(M2FLib.GoodPath(sDocFolder, True, "\"), sDocName)

    Catch ex As Exception
      MsgBox(ex.Message, MsgBoxStyle.Critical, m_Header)
    Finally
      btnOpenExisting.Enabled = True
    End Try
  End Sub

  Private Sub btnSelectRuleDoc_Click(sender As Object, e As EventArgs) Handles btnSelectRuleDoc.Click
    Try
      Using dlgFileOpen As New Microsoft.WindowsAPICodePack.Dialogs.CommonOpenFileDialog()
        dlgFileOpen.DefaultExtension = "*.docx"
        dlgFileOpen.Filters.Add(New Microsoft.WindowsAPICodePack.Dialogs.CommonFileDialogFilter("Rule Documents", "*.docx"))
        dlgFileOpen.EnsureFileExists = True
        dlgFileOpen.EnsurePathExists = True
        dlgFileOpen.IsFolderPicker = False
        dlgFileOpen.Multiselect = False
        dlgFileOpen.Title = "Select existing Rule Document"
        dlgFileOpen.InitialDirectory = m_WordDocsLastPath
        If dlgFileOpen.ShowDialog(Me.Handle.ToInt32) = Microsoft.WindowsAPICodePack.Dialogs.CommonFileDialogResult.Ok Then
          ' The path as Windows writes it: Mono's dialog hands it back with "/".
          Dim FileName As String = dlgFileOpen.FileNames(0).Replace(IO.Path.DirectorySeparatorChar, "\"c)
          ' Assigning the text fires txtRuleDoc_TextChanged, which refreshes Save and Open. The
          ' fields below are set directly rather than through RuleDocName, which would rebuild the
          ' text.
          txtRuleDoc.Text = FileName
          ' Here the folder has no trailing backslash: "C:\Rules\Doc.docx" gives "C:\Rules".
          m_RuleDocFolder = FileName.Substring(0, FileName.LastIndexOf("\"))
          m_RuleDocName = FileName.Substring(FileName.LastIndexOf("\") + 1)
          ' The last-used path is compared and stored in this form without a trailing backslash,
          ' while btnOpenExisting_Click stores it with one.
          If m_RuleDocFolder <> m_WordDocsLastPath Then
            m_WordDocsLastPath = m_RuleDocFolder
            INIRegistryLib.SetM2FRegValue(INIRegistryLib.M2FRegType.MailToFile_SETTINGS, "AA_DocsLast", m_WordDocsLastPath, Microsoft.Win32.RegistryValueKind.String)
          End If
        Else
          Exit Sub
        End If
      End Using

    Catch ex As Exception
      MsgBox(ex.Message, MsgBoxStyle.Critical, m_Header)
    End Try
  End Sub

  Private Sub btnOpen_Click(sender As Object, e As EventArgs) Handles btnOpen.Click
    Try
      Dim sFullPathName As String = txtRuleDoc.Text.Trim
      ' Splits the shown path at its last backslash, so "C:\Rules\Doc.docx" gives "C:\Rules\" and
      ' "Doc.docx". Errors are logged, not shown.
      Dim sDocFolder As String = sFullPathName.Substring(0, sFullPathName.LastIndexOf("\") + 1)
      Dim sDocName As String = sFullPathName.Substring(sFullPathName.LastIndexOf("\") + 1)
      AutoArchive.OpenRuleDocument(sDocFolder, sDocName)
    Catch ex As Exception
      Call PublicValues.LogError(ex.Message, "btnOpen_Click")
    End Try
  End Sub
End Class
