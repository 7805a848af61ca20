Partial Public Class COMAVTControl
    Inherits System.Windows.Forms.UserControl

    'These sync objects should be referenced by each class/feature name to lock context to that specific resource
    Private SyncRoot As New Object

    'These are setup by the tab calling this form
    Dim _DUTidx As Integer = 0
    Dim _GARVIDEXOffsetOfDUTIdx As Integer = 0
    ''' <summary>
    ''' Starts at -1 rather than 0, so its unassigned state differs from the zero defaults above.
    ''' </summary>
    Dim _ExtraGARVIDEXNo As Integer = -1
    Dim _cmsDisplayCOMMenuSetupFlg As Boolean = False
    ''' <summary>
    ''' Also starts at -1, not a zero value, until the calling tab sets it.
    ''' </summary>
    Dim _HasFocusTabIndex As Integer = -1

    Public Sub New()
        'This call is required by the designer
        InitializeComponent()

        ' Kept after InitializeComponent so the designer controls already exist when Reload runs.
        Reload(False)
    End Sub
End Class
