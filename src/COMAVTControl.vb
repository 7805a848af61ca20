' Designer half of a user control for sending and receiving COM diagnostic messages: it declares
' the buttons, text boxes, combo boxes, check boxes, layout panels and the FarPoint spread that
' make up the form, and it releases the designer's component container on disposal. It also holds
' a shared configuration, a worker thread field, display limits and the array of diagnostic
' command definitions that the control's other partial part works with.
#Region "Imports"

Imports System.ComponentModel
Imports System.IO
Imports System.Runtime.InteropServices.ComTypes
Imports ATDiagComLib
Imports FarPoint.Win

#End Region 'Imports

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class COMAVTControl
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Components are released only on an explicit Dispose call (disposing True), not during
        ' finalization, where other managed objects may already be gone; the Nothing check covers
        ' a control whose designer never created the container.
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        ' The base call runs in both cases, so the control's own handle and child controls are
        ' released whether or not the container existed.
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets Handles clauses elsewhere in the class attach to these controls, and
    ''' assigning a new instance to a field moves those handlers onto the new instance.
    ''' </summary>
    Friend WithEvents btnSend As Button
    Friend WithEvents gbCOMMsg As GroupBox
    Friend WithEvents lblSendId As Label
    Friend WithEvents tbSendID As TextBox
    Friend WithEvents lblSendMessage As Label
    Friend WithEvents tbSendMessage As TextBox
    Friend WithEvents lblReceiveID As Label
    Friend WithEvents tbRcvID As TextBox
    Friend WithEvents lblReceiveMessage As Label
    Friend WithEvents tbRcvMessage As TextBox
    Friend WithEvents btnInitializeGARVIDEX As Button
    Friend WithEvents cbDiagnosticCOMMsg As ComboBox
    Friend WithEvents lblDiagnosticMsg As Label
    Friend WithEvents gbCOMControls As GroupBox
    Friend WithEvents tlpCOMMsg As TableLayoutPanel
    Friend WithEvents tbFloatNumber As TextBox
    Friend WithEvents btnToFloat As Button
    Friend WithEvents cbCOMPortName As ComboBox
    Friend WithEvents lblPortName As Label
    Friend WithEvents DisplayCOMSpread As FarPoint.Win.Spread.FpSpread
    Friend WithEvents DisplayCOMSpread_Sheet1 As FarPoint.Win.Spread.SheetView
    Friend WithEvents cbDisplayCOMEnabled As CheckBox
    Friend WithEvents cmsDisplayCOMMenu As ContextMenuStrip
    Friend WithEvents gbDisplayCOM As GroupBox
    Friend WithEvents cbClear As CheckBox
    Friend WithEvents BtnAdd As Button
    Friend WithEvents BtnRemove As Button
    Friend WithEvents cbCANFD As CheckBox
    Friend WithEvents btnConvertASCII As Button
    Friend WithEvents cbFloatReverseByteOrder As CheckBox
    Friend WithEvents tbByteOffset As TextBox
    Friend WithEvents lblByteOffset As Label
    Friend WithEvents btnClear As Button
    Friend WithEvents cbRemoveCRLF As CheckBox
    Friend WithEvents cbLogToFolder As CheckBox
    Friend WithEvents cbHigh_NormalSpeed As CheckBox
    Friend WithEvents pCOMMsg As Panel
    Friend WithEvents cbXmitObjectNumber As ComboBox
    Friend WithEvents lblObjectNumber As Label
    Friend WithEvents tbXmitFlowPacket As TextBox
    Friend WithEvents lblXmitFlowControlPacket As Label
    Friend WithEvents cbRcvExpectMF As CheckBox
    Friend WithEvents cbAVTISO15765 As CheckBox
    Friend WithEvents btnAVTISO15765Warning As Button
    Friend WithEvents scRcvOperation As SplitContainer
    Friend WithEvents tlpCANRcvOperations As TableLayoutPanel
    Friend WithEvents tlpLINOperations As TableLayoutPanel
    Friend WithEvents lblLINMaster As Label

#Region "Private Declarations"

    Private Const BetweenControlSize As Integer = 3

    Private UpdateComThread As Threading.Thread

    'real time variable
    Public Shared Configuration As ConfigurationStruct

    'instance attribute

    'the cms max added flash, max RowNum
    ' these attribute for each instance, by _ExtraGARVIDEXNo

    Private Const rtbCOMDisplayMaxLines As Integer = 29999

    Private Const DisplayCOMSpreadRowHeight As Integer = 24

    'Save the current has focus tab

#End Region 'Private Declarations

#Region "File Structures"

#Region "COM Messages Initialization Parameters"

    ''' <summary>
    ''' This array is Nothing until something assigns it, so code must check it before reading its
    ''' Length or indexing into it.
    ''' </summary>
    Public DiagnosticCOMCommands() As DiagnosticCOMCommandStruct

#End Region 'COM Messages Initialization Parameters

#End Region 'File Structures

End Class 'COMAVTControl
