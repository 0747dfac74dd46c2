''' <summary>
''' The criteria of one search, taken from the Find dialog. MainScreen.DoSearch filters the
''' folder's mails by them.
''' </summary>
Friend Class Search

    ''' <summary>How several words of a search text combine; at most one flag is set.</summary>
    Friend Structure ConditionType
        Dim Cond_And As Boolean
        Dim Cond_Or As Boolean
        Dim Cond_Whole As Boolean
    End Structure

    ''' <summary>Which mails count by their attachments; exactly one flag is set.</summary>
    Friend Structure AttachmentsType
        Dim ATAll As Boolean
        Dim ATWith As Boolean
        Dim ATWithout As Boolean
    End Structure

    Friend Structure CriteriaType
        Dim CTText As String
        Dim CTCondition As ConditionType
        Dim CTAllFields As Boolean
        Dim CTSubject As Boolean
        Dim CTBody As Boolean
        Dim CTSent As Boolean
        Dim CTRcvd As Boolean
        Dim CTFrom As String
        Dim CTTo As String
        Dim CTCC As String
        Dim CTBCC As String
        Dim CTAny As Boolean
        Dim CTAttachments As AttachmentsType
        Dim CTAttachNames As String
        Dim CTDate As Boolean
        Dim CTFromTime As String
        Dim CTTillTime As String
        Dim CTDirectory As String
        Dim CTSubdirs As Boolean
        Dim CTReread As Boolean
    End Structure

    Friend Criteria As CriteriaType

    ''' <summary>
    ''' Takes the criteria from the dialog. The dates are written in DateTimeFormat, the form of the
    ''' mails' MailID, so that they compare as text. Returns False, after telling the user, when the
    ''' folder does not exist or attachment names are given for mails without attachments.
    ''' </summary>
    Friend Function SetCriteria(ByVal FindForm As Find, ByVal DateTimeFormat As String) As Boolean
        Dim C As New CriteriaType
        With FindForm
            C.CTText = .txtFind.Text.Trim
            ' The condition box lists FindCond1 (all words), FindCond2 (any word) and FindCond3
            ' (the whole text).
            C.CTCondition.Cond_And = (.cboCondition.SelectedIndex <= 0)
            C.CTCondition.Cond_Or = (.cboCondition.SelectedIndex = 1)
            C.CTCondition.Cond_Whole = (.cboCondition.SelectedIndex = 2)
            C.CTAllFields = .rbAllFields.Checked
            C.CTSubject = .rbSubject.Checked OrElse .rbSubjectBody.Checked
            C.CTBody = .rbBody.Checked OrElse .rbSubjectBody.Checked
            C.CTSent = .chkSent.Checked
            C.CTRcvd = .chkRcvd.Checked
            C.CTFrom = .txtFrom.Text.Trim
            C.CTTo = .txtTo.Text.Trim
            C.CTCC = .txtCC.Text.Trim
            C.CTBCC = .txtBCC.Text.Trim
            C.CTAny = .chkAny.Checked
            C.CTAttachments.ATWith = .rbAttWith.Checked
            C.CTAttachments.ATWithout = .rbAttWithout.Checked
            C.CTAttachments.ATAll = Not (C.CTAttachments.ATWith Or C.CTAttachments.ATWithout)
            C.CTAttachNames = .txtAttachNames.Text.Trim
            C.CTDate = .chkBetween.Checked
            ' The earlier date is always the lower bound.
            Dim D1 As Date = .dtpFrom.Value.Date, D2 As Date = .dtpTill.Value.Date
            If D2 < D1 Then
                Dim D As Date = D1 : D1 = D2 : D2 = D
            End If
            C.CTFromTime = D1.ToString(DateTimeFormat)
            C.CTTillTime = D2.ToString(DateTimeFormat)
            C.CTDirectory = .txtDirectory.Text.Trim
            C.CTSubdirs = .chkSubdirs.Checked
            C.CTReread = .chkReread.Checked
        End With
        If Not LocalNetwork.foDirectoryExists(C.CTDirectory) Then
            MessageBox.Show(My.Resources.DirNotFound & vbCrLf & C.CTDirectory, My.Application.Info.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Return False
        End If
        If C.CTAttachments.ATWithout AndAlso C.CTAttachNames <> "" Then
            MessageBox.Show(My.Resources.FindInvalidAtt, My.Application.Info.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Return False
        End If
        Criteria = C
        Return True
    End Function
End Class
