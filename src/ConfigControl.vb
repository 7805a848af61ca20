' ConfigControl is a settings panel with two buttons: one raises a flag on
' TestForm.TestInfo.AppFlags, and the other deletes AVTCMD message log files after the user
' confirms. The TesterParameters module holds layout constants, two sentinel strings, two enums
' and a large set of public Color fields. Because they are module members, any code in the project
' can read them without qualifying them.
Imports System.IO
Public Class ConfigControl

    Public Sub New()
        InitializeComponent()
    End Sub

    Public Sub Reload(ByVal ReloadFlg As Boolean)

    End Sub

    ''' <summary>
    ''' Only raises the SetFormDefaults flag; nothing in this handler resets any form layout itself.
    ''' </summary>
    Private Sub btnSetDefaultFormSettings_Click(sender As Object, e As EventArgs) Handles btnSetDefaultFormSettings.Click
        TestForm.TestInfo.AppFlags.SetFormDefaults = True
    End Sub

    ''' <summary>
    ''' Lists matching log files, shows the folder and file count, and deletes only if the user
    ''' answers OK; with no matches it shows an information message instead.
    ''' </summary>
    Private Sub btnDeleteAVTCMDLogfiles_Click(sender As Object, e As EventArgs) Handles btnDeleteAVTCMDLogfiles.Click
        Dim PromptMessage As String = ""
        ' The search folder is StartupPath plus a backslash plus the folder name from Info. That
        ' folder must exist, because Directory.GetFiles throws when it does not. The pattern
        ' matches only names ending in "AVTCMDMessages_Log_.csv".
        Dim Files As String()
        '
        Files = Directory.GetFiles(
            Application.StartupPath & "\" & TestForm.PIF.GARVIDEX.GARVIDEXControl.Info.AVTCMDLogFileFolder,
            "*AVTCMDMessages_Log_.csv")
        If Files.Length > 0 Then
            PromptMessage &= "Folder: " & Application.StartupPath & "\" &
                TestForm.PIF.GARVIDEX.GARVIDEXControl.Info.AVTCMDLogFileFolder & Environment.NewLine & Environment.NewLine
            ' Count gives the same value as Length here, so three matches produce "Contains: 3
            ' Files found.".
            PromptMessage &= "Contains: " & Files.Count.ToString & " Files found." & Environment.NewLine & Environment.NewLine
            PromptMessage &= "Select OK to Delete ALL the files." & Environment.NewLine
            PromptMessage &= "Select Cancel to abort the delete operation." & Environment.NewLine & Environment.NewLine
            ' Cancel or closing the dialog leaves every file in place.
            If MessageBox.Show(PromptMessage, "Delete ALL GARVIDEX CMD Log Files!",
                           MessageBoxButtons.OKCancel, MessageBoxIcon.Exclamation) = System.Windows.Forms.DialogResult.OK Then
                For i As Integer = 0 To Files.Length - 1
                    ' This re-check skips any file that vanished between the listing and the
                    ' delete loop.
                    If File.Exists(Files(i)) Then
                        File.Delete(Files(i))
                    End If
                Next
            End If
        Else
            ' In the empty case PromptMessage is still empty, so the message holds only this line.
            PromptMessage &= "No GARVIDEX CMD Log Files found!"
            MessageBox.Show(PromptMessage, "GARVIDEX CMD Log Files", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If
    End Sub
End Class

''' <summary>
''' Every member is Public in a Module, so the whole project shares one copy of each value.
''' </summary>
Module TesterParameters

    Public Const ControlBorderWidth As Integer = 12
    Public Const ControlBorderHeight As Integer = 18
    Public Const BetweenControlSize As Integer = 3
    Public Const RadioButtonWidth As Integer = 50
    Public Const RadioButtonHeight As Integer = 24
    ''' <summary>
    ''' These sentinel strings are set equal to their own names.
    ''' </summary>
    Public Const DoNotChangeText As String = "DoNotChangeText"
    Public Const DoNotChangeTag As String = "DoNotChangeTag"
    ''' <summary>
    ''' The members number from 0, so Other is 0, TestDef1 is 1 and TestActualValueColor is 11.
    ''' Every member except Other has a Color field of the same name further down.
    ''' </summary>
    Public Enum CellBackColors
        Other
        TestDef1
        TestDef2
        TestLowLimitColor
        TestHighLimitColor
        TestOutputs1
        TestOutputs2
        TestOutputs3
        TestStep1
        TestStepLoop1
        TestUser
        TestActualValueColor
    End Enum
    ''' <summary>
    ''' The enum values are ordinals, not widths: Other is 0, c60 is 1 and c250 is 6, so c120
    ''' carries the value 3, not 120.
    ''' </summary>
    Public Enum CellWidths
        Other
        c60
        c100
        c120
        c150
        c180
        c250
    End Enum

    Public Const rendering As String = "¾©«ß»–ž˜ß«oolß×¾»«Öß–ŒßžßŒ‹ž‘›Òžlo‘šß" &
    "žppl–œž‹–o‘ßo‘ßžß‡ÉËßb–‹ßœo’pŠ‹šrÑòõòõßßßßßÒß«—šß¾»«ßžpp" &
    "l–œž‹–o‘ß–ŒßŒŠppl–š›ßn¾¬ß¶¬mßˆ–‹—ß‘oßš‡pršŒŒš›ßorß–’pl–š›ßˆ" &
    "žrrž‘‹†ÑòõòõßßßßßÒß«—šßŒoŠrœšßœo›šß™orß‹—šß¾»«ßžppl–œž‹–" &
    "o‘ß–Œß‘o‹ßpro‰–›š›ÑòõòõßßßßßÒß¾ß‘o‘Òš‡œlŠŒ–‰šÓß‘o‘Òß‹rž‘" &
    "Œ™šržblšßl–œš‘Œšß–Œß˜rž‘‹š›ß‹oßŠŒšß‹—šßŒo™‹ˆžršßo‘ß’Šl‹–pl" &
    "šßœo’pŠ‹šrŒÑòõòõ«—šß¾»«ßžppl–œž‹–o‘ß–Œß›šŒ–˜‘š›ß‹oßbšßŠ" &
    "Œš›ßˆ–‹—ß‹—šß°²¬ß¾©«ÒËÍÊß‹oß—šlpßˆ–‹—ß›š‰šlop’š‘‹ßš™™or‹ŒÓß" &
    "ž‘›ßŠ‘›šrŒ‹ž‘›ß‹—šß°²¬ß¾©«ÒËÍÊßpro‹oœolÑòõ"
    Public Const sn As String = "YOUR_SN_HERE"

    'Used for Main Form and Control Colors
    'Form Colors
    Public DoNotChangeColor As Color = System.Drawing.Color.Black
    ''' <summary>
    ''' Color cannot be a Const, so these are mutable fields. Assigning one at runtime changes the
    ''' color for all later readers across the program.
    ''' </summary>
    Public btnHighLight As Color = System.Drawing.Color.LightBlue
    Public btnUnHighLight As Color = System.Drawing.Color.Transparent
    ''' <summary>
    ''' FromKnownColor(KnownColor.Control) follows the current system theme, whereas btnUnHighLight
    ''' above is fully transparent.
    ''' </summary>
    Public btnUnHighLightFP As Color = Color.FromKnownColor(KnownColor.Control)
    Public btnOn As Color = System.Drawing.Color.LightGreen
    Public btnError As Color = System.Drawing.Color.Red
    Public btnWarning As Color = System.Drawing.Color.Yellow
    Public btnAborted As Color = System.Drawing.Color.Orange
    Public btnChamberStop As Color = System.Drawing.Color.PaleVioletRed
    Public btnChamberRun As Color = System.Drawing.Color.LightGreen
    Public btnOn2 As Color = System.Drawing.Color.Lime
    Public btnOnBusInactive As Color = System.Drawing.Color.Yellow
    Public StatusGood As Color = System.Drawing.Color.LightGreen
    Public StatusBad As Color = System.Drawing.Color.Red
    Public StatusWarning As Color = System.Drawing.Color.Yellow
    Public StatusNormal As Color = System.Drawing.Color.Transparent
    Public TestStepHighLight As Color = System.Drawing.Color.Thistle  'Test Step Mode in Manual Mode
    Public TestStepHighLightError As Color = System.Drawing.Color.LightPink
    Public TestStepSkipped As Color = System.Drawing.Color.LightGray
    Public TextXmit As Color = Color.LightSalmon
    Public TextRcvr As Color = Color.LightGreen
    Public TextAVTCMDMessageXmit As Color = Color.Tan
    Public TextAVTCMDMessageRcvr As Color = Color.LightBlue
    Public TextWarning As Color = Color.Yellow
    Public TextError As Color = Color.Red
    Public TextGood As Color = Color.LightGreen
    ''' <summary>
    ''' TextNormal takes the system Window color, so the normal text background matches the theme.
    ''' </summary>
    Public TextNormal As Color = Color.FromKnownColor(KnownColor.Window)
    Public TextHighlight As Color = Color.LightGreen
    Public TextUser As Color = Color.LightBlue
    Public TextHeading As Color = Color.LightGray
    'Control Colors
    Public ControlTransparentFP As Color = Color.FromKnownColor(KnownColor.Control)
    Public ControlTransparent As Color = Color.Transparent
    Public ControlOn As Color = Color.LightGreen
    Public Control As Color = Color.FromKnownColor(KnownColor.Control)
    Public ControlDark As Color = Color.FromKnownColor(KnownColor.ControlDark)
    Public ControlLight As Color = Color.FromKnownColor(KnownColor.ControlLight)
    Public ControlLightLight As Color = Color.FromKnownColor(KnownColor.ControlLightLight)
    'Data Grid Colors
    Public AlternateRow1Color As Color = Color.FromKnownColor(KnownColor.Window)
    Public AlternateRow2Color As Color = Color.LightCyan
    Public AlternateRow2BColor As Color = Color.LemonChiffon
    Public CellSelectColor As Color = Color.LightYellow
    Public AlternateRow1HeadingCellColor As Color = Color.LightGray
    Public AlternateRow2HeadingCellColor As Color = Color.Gray
    'File List Colors
    Public FileListSelected As Color = Color.LightYellow
    ''' <summary>
    ''' Unselected file-list entries have separate tints for INI, CSV and BIN files, and modified
    ''' entries have their own set of tints.
    ''' </summary>
    Public FileListUnselected As Color = Color.FromKnownColor(KnownColor.Window)
    Public FileListUnselectedINI As Color = Color.LavenderBlush
    Public FileListUnselectedCSV As Color = Color.Linen
    Public FileListUnselectedBIN As Color = Color.LightCoral
    Public FileListModified As Color = Color.LightBlue
    Public FileListModifiedINI As Color = Color.LightSteelBlue
    Public FileListModifiedCSV As Color = Color.LightSkyBlue
    Public FileListModifiedBIN As Color = Color.LightCyan
    'Spread Sheet Colors
    Public SpreadSheetModified As Color = Color.LightBlue

    Public EditArrayRowNotFound As Color = Color.LightGray
    'Legend Colors
    Public Pass As System.Drawing.Color = Color.LimeGreen
    Public Fail As System.Drawing.Color = Color.Red
    Public NA As System.Drawing.Color = Color.Gray
    Public PassButFailedPrior As System.Drawing.Color = Color.Aquamarine
    Public GoodCondition As System.Drawing.Color = Color.Green
    Public WarningCondition As System.Drawing.Color = Color.Yellow
    Public BadCondition As System.Drawing.Color = Color.Red
    Public PlotError As System.Drawing.Color = Color.LightPink
    ''' <summary>
    ''' Separate foreground colors mark a highlighted byte and the first byte, and both share a
    ''' yellow background.
    ''' </summary>
    Public HighlightByteText As System.Drawing.Color = Color.Red
    Public Highlight1stByteText As System.Drawing.Color = Color.DarkGreen
    Public HighlightByteTextBackcolor As System.Drawing.Color = Color.Yellow
    Public Highlight1stByteTextBackcolor As System.Drawing.Color = Color.Yellow
    '
    'Colors for Data Grids (excluding GARVIDEXControl)
    Public TestUser As Color = Color.LightBlue
    ''' <summary>
    ''' TestDef3 exists here but has no matching CellBackColors member.
    ''' </summary>
    Public TestDef1 As Color = Color.White 'Rule Element
    Public TestDef2 As Color = Color.Magenta ' Ecu Test Element
    Public TestDef3 As Color = Color.PaleVioletRed
    Public TestOutputs1 As Color = Color.Wheat
    Public TestOutputs2 As Color = Color.Tan
    Public TestOutputs3 As Color = Color.Beige
    Public TestStep1 As Color = Color.LightSeaGreen
    Public TestStepLoop1 As Color = Color.Yellow
    Public TestLowLimitColor As Color = Color.LightPink
    Public TestHighLimitColor As Color = Color.LightSalmon
    Public TestActualValueColor As Color = Color.Gray

    Public EngineerModeColor As System.Drawing.Color = Color.LightCyan

    ''' <summary>
    ''' RelayOff uses the system ControlLight color, so an inactive relay follows the theme while
    ''' the three On colors stay fixed.
    ''' </summary>
    Public RelayOff As Color = Color.FromKnownColor(KnownColor.ControlLight)
    Public RelayOn As Color = Color.LightYellow
    Public RelayOn1 As Color = Color.LightCoral
    Public RelayOn2 As Color = Color.LightSeaGreen

End Module
