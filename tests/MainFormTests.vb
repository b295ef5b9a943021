''' <summary>
''' Drives the main form as a user does: the real menu items are clicked with PerformClick, the
''' dialogs they open are answered from a timer (under Mono they are forms of this process), and
''' the picture's mouse events are raised on PictureBox1. Each test runs in a folder of its own, so
''' Tr2D-Results.txt lands there.
''' </summary>
Public Class MainFormTests
    Implements IDisposable

    ' Joints (0,0), (2000,0), (4000,0), (2000,1500); joint 1 pinned, joint 3 on rollers, 10000
    ' down at joint 2. By hand: member 2-4 carries +10000, the diagonals -8333.3 (5/3 of the half
    ' load 5000) and the chords +6666.7 (4/3 of it); stresses are these over A = 1000.
    Private Const Truss As String = "4,5,2,1
1,0,0
2,2000,0
3,4000,0
4,2000,1500
1,1,2,2.05e5,1000
2,2,3,2.05e5,1000
3,1,4,2.05e5,1000
4,4,3,2.05e5,1000
5,2,4,2.05e5,1000
1,1,1
3,0,1
2,0,-10000
""Test truss"""

    Private ReadOnly folder As String = IO.Path.Combine(IO.Path.GetTempPath(), IO.Path.GetRandomFileName())
    Private ReadOnly startFolder As String = Environment.CurrentDirectory
    Private ReadOnly messages As New List(Of String)
    Private ReadOnly form As tr2dMainForm
    Private Const Hidden = Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic

    ' The form is made as the program makes it: the application framework's OnCreateMainForm sets
    ' MainForm.
    Public Sub New()
        IO.Directory.CreateDirectory(folder)
        Environment.CurrentDirectory = folder
        Dim app As New Global.tr2d.My.MyApplication()
        app.GetType().GetMethod("OnCreateMainForm", Hidden).Invoke(app, Nothing)
        form = CType(app.GetType().GetProperty("MainForm", Hidden).GetValue(app), tr2dMainForm)
        form.Show()
        Application.DoEvents()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        form.Dispose()
        Environment.CurrentDirectory = startFolder
        IO.Directory.Delete(folder, True)
    End Sub

    ' Clicks a menu item and answers as many modal dialogs as dialogs says: the first gets
    ' fileName in its name box when one is given, and each is closed with its accept button.
    ' A message box's text goes to messages.
    Private Sub Click(item As ToolStripMenuItem, dialogs As Integer, Optional fileName As String = Nothing)
        Dim answered As New List(Of Form)
        Using timer As New Timer With {.Interval = 50}
            AddHandler timer.Tick,
                Sub()
                    Dim dialog = Application.OpenForms.Cast(Of Form)().LastOrDefault(Function(f) f.Modal AndAlso Not answered.Contains(f))
                    If dialog Is Nothing OrElse answered.Count = dialogs Then Return
                    answered.Add(dialog)
                    Dim text = dialog.GetType().GetField("msgbox_text", Hidden)
                    If text IsNot Nothing Then messages.Add(CStr(text.GetValue(dialog)))
                    If fileName IsNot Nothing Then
                        AllControls(dialog).First(Function(c) c.GetType() Is GetType(ComboBox) AndAlso CType(c, ComboBox).DropDownStyle = ComboBoxStyle.DropDown).Text = fileName
                        fileName = Nothing
                    End If
                    dialog.AcceptButton.PerformClick()
                End Sub
            timer.Start()
            item.PerformClick()
        End Using
        Application.DoEvents()
    End Sub

    Private Shared Function AllControls(parent As Control) As IEnumerable(Of Control)
        Return parent.Controls.Cast(Of Control)().SelectMany(Function(c) {c}.Concat(AllControls(c)))
    End Function

    Private Sub Read(model As String, Optional messageBoxes As Integer = 0)
        Dim path = IO.Path.Combine(folder, "model.t2d")
        IO.File.WriteAllText(path, model)
        ' Mono's dialog opens in the folder it last used, which an earlier test has deleted.
        form.OpenFileDialog1.InitialDirectory = folder
        Click(form.読み込みRToolStripMenuItem, 1 + messageBoxes, path)
    End Sub

    Private Sub Analyse(model As String)
        Read(model)
        Click(form.実行EToolStripMenuItem, 1)
    End Sub

    ' Counts the picture's pixels within 40 of a colour in each channel, in an area or all of it.
    Private Function Pixels(color As Color, Optional area As Rectangle = Nothing) As Integer
        Using bmp As New Bitmap(form.PictureBox1.Width, form.PictureBox1.Height)
            form.PictureBox1.DrawToBitmap(bmp, New Rectangle(0, 0, bmp.Width, bmp.Height))
            If area.IsEmpty Then area = New Rectangle(0, 0, bmp.Width, bmp.Height)
            Dim count = 0
            For x = area.Left To area.Right - 1
                For y = area.Top To area.Bottom - 1
                    Dim p = bmp.GetPixel(x, y)
                    If Math.Abs(CInt(p.R) - color.R) < 40 AndAlso Math.Abs(CInt(p.G) - color.G) < 40 AndAlso Math.Abs(CInt(p.B) - color.B) < 40 Then count += 1
                Next
            Next
            Return count
        End Using
    End Function

    Private Sub Mouse(name As String, button As MouseButtons, x As Single, y As Single, Optional delta As Integer = 0)
        GetType(Control).GetMethod("On" & name, Hidden).Invoke(form.PictureBox1, {New MouseEventArgs(button, 1, CInt(x), CInt(y), delta)})
    End Sub

    Private Function Hover(x As Single, y As Single) As String
        Mouse("MouseMove", MouseButtons.None, x, y)
        Return form.ToolTip1.GetToolTip(form.PictureBox1)
    End Function

    <Fact>
    Public Sub StartShowsTheMenusWithAnalysisAndDisplayDisabled()
        Assert.Equal("TR2D", form.Text)
        Assert.Equal({"ファイル(&F)", "解析(&A)", "表示・編集(&E)", "Version(&V)"}, form.MenuStrip1.Items.Cast(Of ToolStripItem)().Select(Function(i) i.Text))
        Assert.False(form.解析AToolStripMenuItem.Enabled)
        Assert.False(form.表示編集EToolStripMenuItem.Enabled)
    End Sub

    <Fact>
    Public Sub ReadDrawsTheModelAndEnablesAnalysis()
        Read(Truss)
        Assert.True(form.解析AToolStripMenuItem.Enabled)
        Assert.False(form.表示編集EToolStripMenuItem.Enabled)
        Assert.True(Pixels(Color.Black) > 0, "members")
        Assert.True(Pixels(Color.Red) > 0, "load arrow")
        Assert.True(Pixels(Color.Blue) > 0, "member numbers and supports")

        ' More joints than half the limit: there are twice as many freedoms as joints.
        Read("600,1,0,0" & String.Concat(Enumerable.Range(1, 600).Select(Function(i) $"{vbLf}{i},{i},{i Mod 2}")) & "
1,1,2,2.05e5,1000
""600 joints""")
        Assert.True(form.解析AToolStripMenuItem.Enabled)
    End Sub

    <Fact>
    Public Sub ReadReportsJointRecordsOutOfOrder()
        ' Joint 3 comes second: the message names it, and joint 2 after it gives a second one.
        Read("3,2,1,0
1,0,0
3,1000,800
2,2000,0
1,1,2,2.05e5,1000
2,2,3,2.05e5,1000
1,1,1
""Out of order""", 2)
        Assert.Equal({"節点データエラー  節点No= 3", "節点データエラー  節点No= 2"}, messages)
    End Sub

    <Fact>
    Public Sub ExecuteSolvesAndWritesTheReport()
        Analyse(Truss)
        Dim report = IO.File.ReadAllLines(IO.Path.Combine(folder, "Tr2D-Results.txt"))
        Dim stresses = report.SkipWhile(Function(l) Not l.Contains("応    力")).Skip(1).Take(5).Select(Function(l) l.Split({" "c}, StringSplitOptions.RemoveEmptyEntries).Last())
        Assert.Equal({"6.6667e+00", "6.6667e+00", "-8.3333e+00", "-8.3333e+00", "1.0000e+01"}, stresses)
        Assert.StartsWith("■最大応力 = 1.000E+01 (要素番号 5 )", form.ToolStripStatusLabel1.Text)
        Assert.Equal({"有限要素解析 終了"}, messages)
        Assert.True(form.表示編集EToolStripMenuItem.Enabled)
        Assert.False(form.解析AToolStripMenuItem.Enabled)
    End Sub

    <Fact>
    Public Sub DeformedShapeDrawsDottedRedMembers()
        Analyse(Truss)
        Dim loadArrow = Pixels(Color.Red)
        Click(form.変形図ToolStripMenuItem, 0)
        Assert.True(Pixels(Color.Red) > loadArrow + 300)
    End Sub

    <Fact>
    Public Sub MemberStressColoursMembersWithALegend()
        Analyse(Truss)
        Click(form.要素応力SToolStripMenuItem, 0)
        Assert.True(Pixels(Color.DarkRed) > 0, "member 5, the largest stress")
        Assert.True(Pixels(Color.DeepSkyBlue) > 0, "legend")
    End Sub

    <Fact>
    Public Sub MemberStressNotesWhenAllStressesAreEqual()
        Analyse("2,1,2,1
1,0,0
2,3000,4000
1,1,2,2.05e5,1000
1,1,1
2,1,0
2,0,-1000
""One member""")
        Click(form.要素応力SToolStripMenuItem, 0)
        Assert.Equal(0, Pixels(Color.DeepSkyBlue))
        Assert.True(Pixels(Color.Red, New Rectangle(0, 0, 300, 30)) > 0, "note")
    End Sub

    <Fact>
    Public Sub CopyPutsThePictureOnTheClipboard()
        Analyse(Truss)
        Clipboard.Clear()
        Click(form.コピーCToolStripMenuItem, 1)
        ' Mono's X11 clipboard tells that it holds an image but does not hand it back.
        Assert.True(Clipboard.ContainsImage())
        Assert.Equal("図をクリップボードにコピーしました。", messages.Last())
    End Sub

    <Fact>
    Public Sub VersionOpensTheVersionForm()
        Click(form.Ver表示VToolStripMenuItem, 0)
        Using shown = Application.OpenForms.OfType(Of Version)().Single()
            Assert.Contains(shown.Controls.Cast(Of Control)(), Function(c) c.Text = "Ver.1.04 (2025/07)")
        End Using
    End Sub

    <Fact>
    Public Sub PictureShowsTipsAndPansZoomsAndRestores()
        Analyse(Truss)
        ' x spans 8% to 90% of the width, which sets the scale for both axes, and y is centred
        ' between 10% and 90% of the height: joint 2 (2000,0) and member 5's midpoint (2000,750).
        Dim scale = 0.82F * form.PictureBox1.Width / 4000
        Dim x = 0.49F * form.PictureBox1.Width, middle = 0.5F * form.PictureBox1.Height
        Dim joint = middle + 750 * scale
        Const JointTip = "節点 2 : ux = 6.504E-02, vy = -3.293E-01"
        Const MemberTip = "要素 5 : σ = 1.000E+01"
        Assert.Equal(JointTip, Hover(x, joint))
        Assert.Equal(MemberTip, Hover(x, middle))

        Mouse("MouseDown", MouseButtons.Left, 100, 100)
        Mouse("MouseMove", MouseButtons.Left, 130, 120)
        Mouse("MouseUp", MouseButtons.Left, 130, 120)
        Assert.Equal(JointTip, Hover(x + 30, joint + 20))

        Mouse("MouseClick", MouseButtons.Middle, 0, 0)
        Assert.Equal(JointTip, Hover(x, joint))

        ' One wheel step zooms by 1.1 about the cursor, so the midpoint moves 1.1 times as far.
        Mouse("MouseWheel", MouseButtons.None, x, joint, 120)
        Assert.Equal(MemberTip, Hover(x, joint - 1.1F * 750 * scale))
    End Sub
End Class
