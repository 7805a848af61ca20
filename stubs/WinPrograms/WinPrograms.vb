' Stand-in for the Windows programs SoldaBex starts: NotePad.exe (shows an error or settings file),
' explorer.exe (opens a log folder), AutoUpdate.exe and OMSIPSetup.exe (GARVIDEX tab buttons).
' The build copies this one program under those names; each copy shows a window titled with its own
' file name and, when given a file, the file's text (read-only), or when given a folder, its listing.
Imports System.Drawing
Imports System.IO
Imports System.Windows.Forms

Module WinPrograms
    <STAThread>
    Sub Main(args As String())
        Dim name = Path.GetFileName(Reflection.Assembly.GetEntryAssembly.Location)
        Dim target = String.Join(" ", args).Trim(""""c)     ' the callers pass one unquoted path
        Dim text = ""
        If File.Exists(target) Then
            text = File.ReadAllText(target)
        ElseIf Directory.Exists(target) Then
            text = String.Join(vbLf, Directory.GetDirectories(target).Select(Function(d) Path.GetFileName(d) & "/").OrderBy(Function(d) d).
                               Concat(Directory.GetFiles(target).Select(Function(f) Path.GetFileName(f)).OrderBy(Function(f) f)))
        ElseIf target <> "" Then
            text = target & ": not found"
        End If
        Dim form As New Form With {.Text = If(target = "", name, name & " - " & target), .Width = 800, .Height = 600}
        Dim box As New TextBox With {.Multiline = True, .ReadOnly = True, .ScrollBars = ScrollBars.Both, .WordWrap = False,
                                     .Dock = DockStyle.Fill, .Font = New Font(FontFamily.GenericMonospace, 10),
                                     .Text = text.Replace(vbCrLf, vbLf).Replace(vbLf, vbCrLf)}
        form.Controls.Add(box)
        AddHandler form.Shown, Sub() box.Select(0, 0)
        Application.Run(form)
    End Sub
End Module
