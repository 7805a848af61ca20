' Designer-generated half of a Windows Forms user control that declares its child controls, layout
' constants for FarPoint Spread sheets, Win32 window-lookup imports and shared public state.
' Dispose releases the designer component container and then the base control. The WithEvents
' fields let Handles clauses bind events without manual wiring, and the public fields start as
' Nothing until assigned.
Imports FarPoint.Win.Spread
Imports System.Threading


<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class GARVIDEXControl
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The disposing flag is true only on an explicit Dispose call, and components stays
        ' Nothing when the designer adds no non-visual components, so both checks are needed.
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        ' Runs on every path, so the base control and its window handle are released even when
        ' components is Nothing.
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Friend lets other code in the same assembly reach these controls directly.
    ''' </summary>
    Friend WithEvents btnBrowseDwnFile As Button
    Friend WithEvents btnSendDwnFile As Button
    Friend WithEvents tbDwnFilename As TextBox
    Friend WithEvents lblSendDwnFile As Label
    Friend WithEvents sc1GARVIDEX As SplitContainer
    Friend WithEvents lblIPAddress As Label
    Friend WithEvents btnSetIPAddress As Button
    Friend WithEvents lblAutoUpdate As Label
    Friend WithEvents BtnAutoUpdate As Button
    Friend WithEvents lblIPSetup As Label
    Friend WithEvents BtnIPSetup As Button
    Friend WithEvents cbSendInitializeOnConnect As CheckBox
    Friend WithEvents lblIPPort As Label
    Friend WithEvents btnIPPort As Button
    Friend WithEvents pCOMMsg As Panel
    Friend WithEvents cbLogGARVIDEXCommandMessages As CheckBox
    Friend WithEvents btnOpenFolder As Button
    Friend WithEvents rbSW As RadioButton
    Friend WithEvents rbHS As RadioButton
    Friend WithEvents tlpSWCANControls As TableLayoutPanel
    Friend WithEvents gbSWCANMode As GroupBox
    Friend WithEvents btnPortUpdate As Button
    Friend WithEvents rbSWCNormal As RadioButton
    Friend WithEvents rbSWCWakeup As RadioButton
    Friend WithEvents rbSWCHighSpeed As RadioButton
    Friend WithEvents gbRelay As GroupBox
    Friend WithEvents rbRelayOff As RadioButton
    Friend WithEvents rbRelayOn As RadioButton
    Friend WithEvents gbPorts As GroupBox
    Friend WithEvents tlpPorts As TableLayoutPanel
    Friend WithEvents gbPortConfigurationInfo As GroupBox
    Friend WithEvents rtbDefaultConfigurationInfo As RichTextBox
    Friend WithEvents scCANorLIN As SplitContainer
    Friend WithEvents rtbInitializeWarning As RichTextBox
    Friend WithEvents gbWarning As GroupBox
    Friend WithEvents lblCommandsInBetweenTime As Label
    Friend WithEvents tbCommandsInBetweenTime As TextBox

    ''' <summary>
    ''' ScrollBarPolicy.Always keeps both scroll bars visible even when the content fits.
    ''' </summary>
    Private Const VerticalScrollBarPolicy As ScrollBarPolicy = ScrollBarPolicy.Always
    Private Const HorizontalScrollBarPolicy As ScrollBarPolicy = ScrollBarPolicy.Always
    Private Const ScrollBarTrackPolicy As ScrollBarTrackPolicy = ScrollBarTrackPolicy.Off
    ''' <summary>
    ''' With 24-pixel rows and 2 displayed rows, the visible text area is 24 × 2 = 48 pixels tall.
    ''' </summary>
    Public Const GARVIDEXIpAddressSpreadRowTextHeight As Integer = 24
    Public Const GARVIDEXIpAddressSpreadDisplayRowCount As Integer = 2
    Public Const GARVIDEXIpAddressCellParameterMinWidth As Integer = 50
    Public Const GARVIDEXIpAddressCellParameterAlignment As CellHorizontalAlignment = CellHorizontalAlignment.Center
    Private _GARVIDEXClass As ClassGARVIDEX
    Private _GARVIDEX As ClassGARVIDEX.GARVIDEXParametersStruct

#Region "I/O Functions"


    ''' <summary>
    ''' Declare Auto uses the Unicode FindWindowW on NT-based Windows, and FindWindow returns
    ''' IntPtr.Zero when no window matches.
    ''' </summary>
    Private Declare Auto Function FindWindow Lib "user32.dll" Alias "FindWindow" _
        (ByVal lpClassName As String _
        , ByVal lpWindowName As String) _
        As IntPtr

    ''' <summary>
    ''' All three declarations share one entry point, and the IntPtr overloads pass IntPtr.Zero as
    ''' NULL so that argument matches any title or class.
    ''' </summary>
    Private Declare Auto Function FindWindowByClass Lib "user32.dll" Alias "FindWindow" _
        (ByVal lpClassName As String _
        , ByVal zero As IntPtr) _
        As IntPtr

    Private Declare Auto Function FindWindowByCaption Lib "user32.dll" Alias "FindWindow" _
        (ByVal zero As IntPtr _
        , ByVal lpWindowName As String) _
        As IntPtr

#End Region

    Public Info As InfoStruct
    ''' <summary>
    ''' Stays Nothing until a list is assigned, so callers must assign it before adding items.
    ''' </summary>
    Public DWNFileCommands As List(Of DWNFileCommandStruct)
    Public DiagnosticGARVIDEXCommands() As DiagnosticGARVIDEXCommandStruct

#Region "Send a message to the selected GARVIDEX"
    Const GARVIDEXAnalyisErrorListFileName As String = "GARVIDEXAnalyisErrors_<Guid>.~sv"
    ''' <summary>
    ''' A class-level Dim is Private, and the field holds Nothing until a Thread is assigned.
    ''' </summary>
    Dim UpdateComThread As Thread

#End Region ' "Send a message to the selected GARVIDEX"


End Class
