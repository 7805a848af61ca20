Namespace My.Resources
    ''' <summary>
    ''' The program's resources: the two ISO15765 warning texts (RTF) from Resources.resx, and the
    ''' check mark of the traffic filter menu (drawn).
    ''' </summary>
    <Global.Microsoft.VisualBasic.HideModuleName()> _
    Friend Module Resources
        Private resourceMan As Global.System.Resources.ResourceManager
        Private checkImage As Global.System.Drawing.Bitmap

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If resourceMan Is Nothing Then
                    resourceMan = New Global.System.Resources.ResourceManager("SoldaBex.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend ReadOnly Property ISO15765Warning() As String
            Get
                Return ResourceManager.GetString("ISO15765Warning")
            End Get
        End Property

        Friend ReadOnly Property ISO15765Warning_Uncheck() As String
            Get
                Return ResourceManager.GetString("ISO15765Warning_Uncheck")
            End Get
        End Property

        Friend ReadOnly Property check() As Global.System.Drawing.Bitmap
            Get
                If checkImage Is Nothing Then
                    checkImage = New Global.System.Drawing.Bitmap(16, 16)
                    Using g = Global.System.Drawing.Graphics.FromImage(checkImage), p As New Global.System.Drawing.Pen(Global.System.Drawing.Color.Black, 2)
                        g.DrawLines(p, {New Global.System.Drawing.Point(3, 8), New Global.System.Drawing.Point(6, 12), New Global.System.Drawing.Point(13, 3)})
                    End Using
                End If
                Return checkImage
            End Get
        End Property
    End Module
End Namespace
