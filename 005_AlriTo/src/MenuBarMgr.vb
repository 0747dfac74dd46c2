Friend Module MenuBarMgr
    'this module manages all items for the menubars of MailToFile and MailToStyle
    'construction:
    '   insert structure M2F_Button, like the examples below
    '   in a Sub enclosure insert the specifications of the button and insert it
    '   in the correspondig menubar (not yet...)
    Private Const M2FMenDefaultCaption As String = "&MailToFile"
    Private Const ESCaption As String = "&MailToStyle"
    Public Enum OutlookBars
        FileMenubar = 1
        InfoMenubar = 2
        StandardBar = 3
    End Enum
    ''' <summary>
    ''' Describes one button independently of how it is built, so the same spec can produce a
    ''' CommandBar control or a menu item. Ranking orders buttons within their Location, and
    ''' BeginGroup puts a separator above the button.
    ''' </summary>
    Structure M2F_Button 'structure to specify the buttons 'this structure can generate both a Commandbar.Control and a MenuItem
        Public Caption As String        'text on the menu item 
        Public Style As Microsoft.Office.Core.MsoButtonStyle
        Public Tooltip As String
        Public PictureIndex As Integer
        Public BeginGroup As Boolean
        Public Ranking As Integer       'order of the item in the menubar
        Public Location As MenuBarMgr.OutlookBars 'parent menubar of toolbar
    End Structure

    ''' <summary>
    ''' Each spec function builds a new value on every call and looks up its texts through LanReg.RR
    ''' at that moment, so rebuilding the menus picks up the current text.
    ''' </summary>
    Public Function LegacyButtonSpecs() As MenuBarMgr.M2F_Button
        'standard in menu 'File', may (could) become obsolete; when the Legacy is the only version
        With LegacyButtonSpecs 'specifications for the MailToFileLegacy button
            .BeginGroup = False
            .Caption = LanReg.LAN.ResString(76, ILang.ResStringType.RSCaptions)                         '"M&ailToFileOud"
            .Location = OutlookBars.FileMenubar         'OLmenubar
            .PictureIndex = 0
            .Ranking = 4
            .Style = Microsoft.Office.Core.MsoButtonStyle.msoButtonIconAndCaption
            .Tooltip = LanReg.LAN.ResString(77, ILang.ResStringType.RSCaptions)                         '"Activeer het oude menu (zonder lint)"
        End With
    End Function

    Public Function VeelToFileButtonSpecs() As MenuBarMgr.M2F_Button
        'Nodig om formaat in modPublic Ribbon te genereren
        'voor Structure zie modMenuMgr  
        'specificaties van de VeelToFile-knop in menu bestanden
        With VeelToFileButtonSpecs
            'forceer constante positie van groep
            .BeginGroup = True  'B
            .Caption = LanReg.LAN.ResString(78, ILang.ResStringType.RSCaptions)                         '"&VeelToFile"
            .Location = OutlookBars.FileMenubar     'C
            .PictureIndex = 0           'E
            ' Rankings in the File menubar run: MailToFile 1, VeelToFile 3, Legacy 4, Help 5,
            ' Settings 6, Overview 8, RemoveExcl and Maintenance 9, Backup 10. Change them
            ' together to keep that order.
            .Ranking = 3                'A  './ Volgorde in menubalk 
            'forceer constante positie van groep
            .Style = Microsoft.Office.Core.MsoButtonStyle.msoButtonIconAndCaption   'D
            .Tooltip = LanReg.LAN.ResString(79, ILang.ResStringType.RSCaptions)                         '"Massaal opslaan van meerdere e-mails"
        End With
    End Function

    Public Function MailToFileMenuButtonSpecs() As MenuBarMgr.M2F_Button
        'standard in menu 'File'
        'specificaties van de MailToFile-knop 
        With MailToFileMenuButtonSpecs
            .BeginGroup = False
            .Caption = M2FMenCaption()
            .Location = OutlookBars.FileMenubar     'C
            ' Picture 100 is shared by the three MailToFile buttons and the MailToStyle button.
            .PictureIndex = 100                'E
            .Ranking = 1                ' './ Volgorde in menubalk 
            .Style = Microsoft.Office.Core.MsoButtonStyle.msoButtonIconAndCaption   'D
            ' The license check runs each time the spec is built, with ShowPopup set to False. The
            ' tooltip therefore reflects the license state when the menu is built, not when the
            ' button is later hovered.
            If M2FLib.MailToFileLicense(False) = 8 Then
                .Tooltip = LanReg.LAN.ResString(114, ILang.ResStringType.RSCaptions) '"Maak een correspondentie-item"
            Else
                .Tooltip = LanReg.LAN.ResString(80, ILang.ResStringType.RSCaptions) '"Kijk hoe je sneller e-maildossiers maakt"
            End If
        End With
    End Function

    Public Function MailToFileMainButtonSpecs() As MenuBarMgr.M2F_Button
        'wel/niet in DIT menu zetten met optie
        'M2FRegSetting("ShowMailToFile",False)
        'standaardplaats is Standaard bar
        'specificaties van de MailToFile-knop 
        With MailToFileMainButtonSpecs
            .BeginGroup = False
            .Caption = M2FMenCaption()
            .Location = OutlookBars.StandardBar     'C
            .PictureIndex = 100           'E
            .Ranking = 3                ' './ Volgorde in menubalk 
            .Style = Microsoft.Office.Core.MsoButtonStyle.msoButtonIconAndCaption   'D
            ' This is the same license-dependent tooltip as on the File-menu button. Keep the
            ' three MailToFile specs in step.
            If M2FLib.MailToFileLicense(False) = 8 Then
                .Tooltip = LanReg.LAN.ResString(114, ILang.ResStringType.RSCaptions) '"Maak een correspondentie-item"
            Else
                .Tooltip = LanReg.LAN.ResString(80, ILang.ResStringType.RSCaptions) '"Kijk hoe je sneller e-maildossiers maakt"
            End If
        End With
    End Function

    Public Function MailToFileInspectorButtonSpecs() As MenuBarMgr.M2F_Button
        'natuurlijk in de menubar van de Inspector terechtkomen
        'specificaties van de MailToFileInspector-knop 
        With MailToFileInspectorButtonSpecs
            .BeginGroup = False
            .Caption = M2FMenCaption()
            .Location = OutlookBars.StandardBar     'C
            .PictureIndex = 100                'E
            .Ranking = 4              ' './ Volgorde in menubalk 
            .Style = Microsoft.Office.Core.MsoButtonStyle.msoButtonIconAndCaption   'D
            If M2FLib.MailToFileLicense(False) = 8 Then
                .Tooltip = LanReg.LAN.ResString(114, ILang.ResStringType.RSCaptions) '"Maak een correspondentie-item"
            Else
                .Tooltip = LanReg.LAN.ResString(80, ILang.ResStringType.RSCaptions) '"Kijk hoe je sneller e-maildossiers maakt"
            End If
        End With
    End Function

    Public Function FileOpenMainButtonSpecs() As MenuBarMgr.M2F_Button
        'standard in 'Main' menu
        'in te voegen op Centrale plaats ivm mogelijk gewijzigd Caption
        'wel/niet in DIT menu zetten met optie
        'M2FRegSetting("ShowFileOpen",Nee)
        'specificaties van de FileOpen-knop
        With FileOpenMainButtonSpecs
            .BeginGroup = False
            ' This is the only caption not taken from LanReg.RR or the settings, so it is the same
            ' in every language.
            .Caption = "FileOpen"
            .Location = OutlookBars.StandardBar   'C
            .PictureIndex = 101
            ' On the standard bar, FileOpen ranks 2, ahead of the MailToFile button at 3.
            .Ranking = 2  ' './ Volgorde in menubalk (beter ook: plaatsings-optie)
            .Style = Microsoft.Office.Core.MsoButtonStyle.msoButtonIconAndCaption      'D
            .Tooltip = LanReg.LAN.ResString(82, ILang.ResStringType.RSCaptions) '"Open de opslagmap"
        End With
    End Function

    Public Function HelpFileMenuButtonSpecs() As MenuBarMgr.M2F_Button
        'specificaties van de HelpFile-knop in menu bestanden
        'word nu geplaats in menu bestanden omdat dan de hele lijst zichtbaar blijft
        With HelpFileMenuButtonSpecs
            'forceer constante positie van groep
            .BeginGroup = True 'B
            .Caption = LanReg.LAN.ResString(84, ILang.ResStringType.RSCaptions)                         '"Help-bestand"
            .Location = OutlookBars.FileMenubar       'ZE
            .PictureIndex = 0        'E
            .Ranking = 5           'A './ Volgorde in menubalk 
            'forceer constante positie van groep
            .Style = Microsoft.Office.Core.MsoButtonStyle.msoButtonCaption      'D
            .Tooltip = LanReg.LAN.ResString(85, ILang.ResStringType.RSCaptions)                         '"handleiding opvragen"
        End With
    End Function

    Public Function HelpInfoMenuButtonSpecs() As MenuBarMgr.M2F_Button
        'specificaties van de HelpFile-knop in de Infobar
        With HelpInfoMenuButtonSpecs
            'forceer constante positie van groep
            .BeginGroup = True 'B
            .Caption = LanReg.LAN.ResString(84, ILang.ResStringType.RSCaptions)                         '"Help-bestand"
            .Location = OutlookBars.InfoMenubar       'ZE
            .PictureIndex = 0        'E
            .Ranking = 7           'A './ Volgorde in menubalk 
            'forceer constante positie van groep
            .Style = Microsoft.Office.Core.MsoButtonStyle.msoButtonCaption      'D
            .Tooltip = LanReg.LAN.ResString(85, ILang.ResStringType.RSCaptions)                         '"handleiding opvragen"
        End With
    End Function

    Public Function OptionsMenuButtonSpecs() As MenuBarMgr.M2F_Button
        'specificaties van de Options-knop in menu bestanden
        'word nu geplaats in menu bestanden omdat dan de hele lijst zichtbaar blijft
        With OptionsMenuButtonSpecs
            'forceer constante positie van groep
            .BeginGroup = False
            .Caption = LanReg.LAN.ResString(213, ILang.ResStringType.RSCaptions)                         '"&Settings"
            .Location = OutlookBars.FileMenubar       'ZE
            .PictureIndex = 0        'E
            .Ranking = 6           'A './ Volgorde in menubalk 
            'forceer constante positie van groep
            .Style = Microsoft.Office.Core.MsoButtonStyle.msoButtonCaption      'D
            .Tooltip = LanReg.LAN.ResString(211, ILang.ResStringType.RSCaptions)                         '"to set several options"
        End With
    End Function

    Public Function MailToStyleInspectorButtonSpecs() As MenuBarMgr.M2F_Button
        'natuurlijk in de menubar van de Inspector terechtkomen
        'specificaties van de MailToStyleInspector-knop 
        With MailToStyleInspectorButtonSpecs
            .BeginGroup = False
            ' Unlike the MailToFile buttons, this caption is a constant and cannot be overridden
            ' from the settings.
            .Caption = ESCaption
            .Location = OutlookBars.StandardBar     'C
            .PictureIndex = 100                'E
            .Ranking = 4              ' './ Volgorde in menubalk 
            .Style = Microsoft.Office.Core.MsoButtonStyle.msoButtonIconAndCaption   'D
            .Tooltip = LanReg.LAN.ResString(164, ILang.ResStringType.RSCaptions) '"Schrijf sneller met tekstbouwstenen"
        End With
    End Function

    Public Function TableViewMenuButtonSpecs() As MenuBarMgr.M2F_Button
        'specificaties van de TableView-knop in menu bestanden
        'word nu geplaats in menu bestanden omdat dan de hele lijst zichtbaar blijft
        With TableViewMenuButtonSpecs
            'forceer constante positie van groep
            .BeginGroup = True 'B
            .Caption = LanReg.LAN.ResString(203, ILang.ResStringType.RSCaptions)                        '"Overview activation"
            .Location = OutlookBars.FileMenubar       'ZE
            .PictureIndex = 0        'E
            .Ranking = 8           'A './ Volgorde in menubalk 
            'forceer constante positie van groep
            .Style = Microsoft.Office.Core.MsoButtonStyle.msoButtonCaption      'D
            .Tooltip = LanReg.LAN.ResString(201, ILang.ResStringType.RSCaptions)                        '"activate the MailToFile Overview of specific fields"
        End With
    End Function

    Public Function RemoveExclMenuButtonSpecs() As MenuBarMgr.M2F_Button
        'specificaties van de RemoveExcl-knop in menu bestanden
        'word nu geplaats in menu bestanden omdat dan de hele lijst zichtbaar blijft
        With RemoveExclMenuButtonSpecs
            'forceer constante positie van groep
            .BeginGroup = True 'B
            .Caption = LanReg.LAN.ResString(247, ILang.ResStringType.RSCaptions)                        '"Remove exclusion"
            .Location = OutlookBars.FileMenubar       'ZE
            .PictureIndex = 0        'E
            .Ranking = 9           'A './ Volgorde in menubalk 
            'forceer constante positie van groep
            .Style = Microsoft.Office.Core.MsoButtonStyle.msoButtonCaption      'D
            ' The tooltip ends with the AutoColumnLabel setting in single quotes, read when the
            ' spec is built. With the fallback ">]", it ends in '>]'.
            .Tooltip = LanReg.LAN.ResString(248, ILang.ResStringType.RSCaptions) & "'" _
            & INIRegistryLib.GetM2FRegINIValue(INIRegistryLib.M2FRegType.MailToFile_SETTINGS, "AutoColumnLabel", ">]") & "'"
        End With
    End Function


    Public Function MaintenanceMenuButtonSpecs() As MenuBarMgr.M2F_Button
        'specificaties van de Maintenance-knop in menu bestanden
        'word nu geplaats in menu bestanden omdat dan de hele lijst zichtbaar blijft
        With MaintenanceMenuButtonSpecs
            'forceer constante positie van groep
            .BeginGroup = True 'B
            .Caption = LanReg.LAN.ResString(216, ILang.ResStringType.RSCaptions)                        '"Maintenance"
            .Location = OutlookBars.FileMenubar       'ZE
            .PictureIndex = 0        'E
            .Ranking = 9           'A './ Volgorde in menubalk 
            'forceer constante positie van groep
            .Style = Microsoft.Office.Core.MsoButtonStyle.msoButtonCaption      'D
            .Tooltip = LanReg.LAN.ResString(4, ILang.ResStringType.RSCaptions)                          '"MailToFile moet handmatig worden opgestart. Selecteer daar de functie die je wilt uitvoeren"
        End With
    End Function

    Public Function BackupMenuButtonSpecs() As MenuBarMgr.M2F_Button
        'specificaties van de Backup/Restore-knop in menu bestanden
        'word nu geplaats in menu bestanden omdat dan de hele lijst zichtbaar blijft
        With BackupMenuButtonSpecs
            'forceer constante positie van groep
            .BeginGroup = False 'B
            .Caption = LanReg.LAN.ResString(217, ILang.ResStringType.RSCaptions)                        '"Backup/Restore"
            .Location = OutlookBars.FileMenubar       'ZE
            .PictureIndex = 0        'E
            .Ranking = 10           'A './ Volgorde in menubalk 
            'forceer constante positie van groep
            .Style = Microsoft.Office.Core.MsoButtonStyle.msoButtonCaption      'D
            .Tooltip = LanReg.LAN.ResString(218, ILang.ResStringType.RSCaptions)                        '"Make a back-up of your profile structure and folder settings. Or restore it."
        End With
    End Function

    Private Function M2FMenCaption() As String
        'retrieves the caption from the registry
        'whether this is used in practice...
        Try
            ' A stored MailToFileButton value replaces the default caption on all three MailToFile
            ' buttons.
            Dim S As String = INIRegistryLib.GetM2FRegINIValue(INIRegistryLib.M2FRegType.MailToFile_SETTINGS, "MailToFileButton", M2FMenDefaultCaption)
            ' An empty stored value is treated as no value, so the button always gets a caption.
            If S = "" Then
                S = M2FMenDefaultCaption
            End If
            M2FMenCaption = S
        Catch ex As Exception
            PublicValues.LogError(ex.Message, "M2FMenCaption")
            M2FMenCaption = M2FMenDefaultCaption
        End Try
    End Function

End Module
