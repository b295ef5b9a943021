''' <summary>
''' Reads a plane truss model from a text file, solves it for joint displacements, writes a results
''' report and draws the model, its magnified deformed shape or a stress-coloured view. Loading
''' fills 1-based global arrays for joints, members, supports and loads, and computes the
''' model-to-pixel mapping sx, sy, xoff, yoff that all drawing reuses. The Execute item must follow
''' a load: maketk assembles tk, bound rewrites constrained freedoms, gauss reduces tk and tf in
''' place into tu, and output1 turns tu into member stresses. Painting applies the pan offset and
''' zoom kept in fields, which the mouse handlers change, then picks a drawing by currentDrawMode.
''' Menu enabling keeps analysis and result views in step with the loaded model.
''' </summary>
Public Class tr2dMainForm
    Private bmp As Bitmap
    Private g As Graphics
    Dim img As Image
    ''' <summary>
    ''' Scale applied after the pan translation in Paint; the wheel multiplies or divides it by 1.1
    ''' and a middle click resets it to 1.
    ''' </summary>
    Private zoom As Single = 1.0F
    ''' <summary>
    ''' Pan in screen pixels; dragging adds the mouse movement, and the wheel adjusts it so the
    ''' point under the cursor stays put.
    ''' </summary>
    Private offsetX As Integer = 0
    Private offsetY As Integer = 0
    Private startX, startY As Integer
    Private startDragPoint As Point
    Private isDragging As Boolean = False
    Private currentDrawMode As DrawModes = DrawModes.NodeElement

    ''' <summary>
    ''' ndmax bounds joints and members, and ndmax2 bounds freedoms at two per joint. All arrays are
    ''' used from index 1, so index 0 stays unused.
    ''' </summary>
    Private Const ndmax = 1000
    Private Const ndmax2 = 2 * ndmax
    ''' <summary>
    ''' tk is a dense square matrix with room for every freedom pair, zeroed and filled by maketk
    ''' over the first n rows and columns only.
    ''' </summary>
    Private xx(ndmax) As Single, yy(ndmax) As Single, tk(ndmax2, ndmax2) As Single
    Private xxg(ndmax) As Single, yyg(ndmax) As Single
    ''' <summary>
    ''' tf is the working load vector that bound and gauss overwrite; tf1 keeps the loads as read
    ''' for the report and the load arrows; tu receives the displacements.
    ''' </summary>
    Private tf(ndmax2) As Single, tu(ndmax2) As Single, tf1(ndmax2) As Single
    ''' <summary>
    ''' fxyno holds the joint number of each load line in file order, so load drawing can find the
    ''' loaded joints.
    ''' </summary>
    Private ee(ndmax) As Single, aa(ndmax) As Single, fxyno(ndmax) As Single
    ''' <summary>
    ''' ifix marks a constrained freedom with a nonzero flag at 2*joint-1 for x and 2*joint for y;
    ''' support symbols are drawn only for flag value 1.
    ''' </summary>
    Private ii(ndmax) As Integer, jj(ndmax) As Integer, ifix(ndmax2) As Integer
    ''' <summary>
    ''' np joints, ne members, nb support lines, nf load lines, and n = 2*np freedoms.
    ''' </summary>
    Private np As Integer, ne As Integer, nb As Integer, nf As Integer, n As Integer
    ''' <summary>
    ''' Member stresses set by output1 and read by the stress view and the tooltip.
    ''' </summary>
    Private sigma(ndmax) As Single
    Private elmflag As Integer = 0, nodeflag As Integer = 0

    ''' <summary>
    ''' Linear map from model to pixels: pixel x = sx*x + xoff and pixel y = sy*y + yoff, with sy
    ''' negative so model y points up on screen.
    ''' </summary>
    Private sx As Single, sy As Single, xoff As Single, yoff As Single
    ''' <summary>
    ''' dxy is the larger of the model's width and height; it sizes load arrows, support triangles
    ''' and the deformation magnification.
    ''' </summary>
    Private dxy As Single, xmax As Single, ymax As Single, xmin As Single, ymin As Single, tfmax As Single
    Private fname As String, name0 As String
    Private myfont1 As New System.Drawing.Font("Century", 10)
    Private myfont2 As New System.Drawing.Font("Century", 8)

    Private Sub tr2dMainF_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        PictureBox1.SizeMode = PictureBoxSizeMode.Zoom
        bmp = New Bitmap(PictureBox1.Width, PictureBox1.Height)
        g = Graphics.FromImage(bmp)
    End Sub

    Private Enum DrawModes
        NodeElement
        DeformedShape
        TrussStress
    End Enum

    ''' <summary>
    ''' The transform translates and then scales, so a drawing point p lands at offset + zoom*p;
    ''' MouseMove inverts this for hit testing. Every mode draws the plain model first so the
    ''' overlays sit on top of it.
    ''' </summary>
    Private Sub PictureBox1_Paint(sender As Object, e As PaintEventArgs) Handles PictureBox1.Paint
        Dim g As Graphics = e.Graphics


        g.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
        g.TranslateTransform(offsetX, offsetY)
        g.ScaleTransform(zoom, zoom)

        Select Case currentDrawMode
            Case DrawModes.NodeElement
                DrawNodeElement(g)

            Case DrawModes.DeformedShape
                DrawNodeElement(g)
                DrawDeformedShape(g)

            Case DrawModes.TrussStress
                DrawNodeElement(g)
                DrawTrussStress(g)
        End Select

    End Sub

    '読み込み InputData
    Private Sub 読み込みRToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 読み込みRToolStripMenuItem.Click
        ' Reads the file with sequential Input calls in a fixed order: the four counts, np joint
        ' lines, ne member lines, nb support lines, nf load lines, then a title. Each line must
        ' start with its item number in sequence.
        Dim i As Integer, no As Integer, i1 As Integer, j1 As Integer
        Dim xk As Single, yk As Single, fxx As Single, fyy As Single, sx0 As Single, sy0 As Single

        OpenFileDialog1.Filter = "データファイル(*.t2*)|*.t2*"

        If OpenFileDialog1.ShowDialog() = DialogResult.OK Then

            fname = OpenFileDialog1.FileName

            ' ファイルのオープン
            ' A load that failed part way may have left file 1 open.
            FileClose(1)
            FileOpen(1, fname, OpenMode.Input)

            ' Input 1行目
            Input(1, np) : Input(1, ne) : Input(1, nb) : Input(1, nf)

            ' Freedom 2k-1 is the x direction of joint k and 2k its y direction.
            n = 2 * np

            ' tf, ifix and tf1 hold one entry a freedom; xx and yy one a joint.
            For i = 1 To n
                tf(i) = 0.0# : ifix(i) = 0 : tf1(i) = 0.0#
                ' In a single-line If every statement after Then belongs to it, so aa, xx and yy
                ' are cleared only for the first np entries.
                If i <= np Then aa(i) = 0.0# : xx(i) = 0.0# : yy(i) = 0.0#    'x,y座標
            Next i

            ' The bounds start at plus and minus 100000 so the first joint inside that range
            ' replaces them.
            xmax = -100000 : ymax = -100000
            xmin = 100000 : ymin = 100000

            For i = 1 To np
                Input(1, no) : Input(1, xk) : Input(1, yk)

                ' Joints must come numbered 1 to np in order. An out-of-sequence number is
                ' reported and execution pauses in an attached debugger.
                If no <> i Then
                    MessageBox.Show("節点データエラー  節点No= " & no)
                    Diagnostics.Debugger.Break()
                End If

                ' The values are stored at index no while the bounds read index i, and the two
                ' agree when the numbering is in sequence.
                xx(no) = xk : yy(no) = yk

                If xx(i) > xmax Then xmax = xx(i)
                If yy(i) > ymax Then ymax = yy(i)
                If xx(i) < xmin Then xmin = xx(i)
                If yy(i) < ymin Then ymin = yy(i)
            Next i

            ' For x from 0 to 4 and y from 0 to 3, dxy = 4.
            dxy = Math.Abs(xmax - xmin)
            If Math.Abs(ymax - ymin) > dxy Then dxy = Math.Abs(ymax - ymin)

            ' Each member line gives its number, start joint, end joint, Young's modulus and
            ' cross-section area. An out-of-sequence number is reported and execution stops.
            For i = 1 To ne
                Input(1, no)
                Input(1, ii(i))
                Input(1, jj(i))
                Input(1, ee(i))
                Input(1, aa(i))
                If no <> i Then MessageBox.Show("要素データエラー  要素No= " & no) : Stop
            Next i

            ' Each support line gives a joint and its x and y flags, stored at that joint's two
            ' freedoms.
            For i = 1 To nb
                Input(1, no) : Input(1, i1) : Input(1, j1)
                ifix(2 * no - 1) = i1 : ifix(2 * no) = j1
            Next i


            tfmax = 0.0#

            ' Each load line gives a joint and its x and y components. tf is later zeroed at
            ' constrained freedoms by bound, while tf1 keeps the values as read. tfmax ends as the
            ' largest absolute component.
            For i = 1 To nf
                Input(1, no) : Input(1, fxx) : Input(1, fyy)
                fxyno(i) = no
                tf(2 * no - 1) = fxx : tf(2 * no) = fyy
                tf1(2 * no - 1) = fxx : tf1(2 * no) = fyy 'ー　鉛直荷重　
                If Math.Abs(fxx) > tfmax Then tfmax = Math.Abs(fxx)
                If Math.Abs(fyy) > tfmax Then tfmax = Math.Abs(fyy)
            Next i

            ' The title is printed at the end of the report.
            Input(1, name0)

            ' ファイルのクローズ
            FileClose(1)

            ' The mapping sends xmin to 8% and xmax to 90% of the width, and ymin to 90% and ymax
            ' to 10% of the height, which flips y. For a 500-pixel width and x from 0 to 4: sx =
            ' (450-40)/4 = 102.5 and xoff = 40*4/4 = 40, so x=0 maps to 40 and x=4 to 450. xmax
            ' must differ from xmin and ymax from ymin.
            sx0 = 0.08 * PictureBox1.Width
            sy0 = 0.1 * PictureBox1.Height
            xk = 0.9 * PictureBox1.Width
            yk = 0.9 * PictureBox1.Height
            sx = (xk - sx0) / (xmax - xmin)
            xoff = (sx0 * xmax - xk * xmin) / (xmax - xmin)
            sy = (sy0 - yk) / (ymax - ymin)
            yoff = (yk * ymax - sy0 * ymin) / (ymax - ymin)

            ' Both axes get the smaller scale magnitude, each keeping its sign, and the axis that
            ' had more room is recentred on its band. For a 400-pixel height and y from 0 to 3, sy
            ' = -106.67 and |sx| = 102.5 is smaller. So sy = -102.5 and yoff = 200 + 153.75 =
            ' 353.75, putting y=0 at 353.75 and y=3 at 46.25.
            If Math.Abs(sx) < Math.Abs(sy) Then
                If sy < 0.0# Then sy = -Math.Abs(sx)
                If sy > 0.0# Then sy = Math.Abs(sx)
                yoff = (sy0 + yk) / 2 - sy * (ymax + ymin) / 2
            End If

            If Math.Abs(sy) < Math.Abs(sx) Then
                If sx < 0.0# Then sx = -Math.Abs(sy)
                If sx > 0.0# Then sx = Math.Abs(sy)
                xoff = (sx0 + xk) / 2 - sx * (xmax + xmin) / 2
            End If

            ' Pixel positions are cached for member drawing, the stress view and hit testing. Load
            ' and support symbols reapply sx and xoff themselves.
            For i = 1 To np
                xxg(i) = sx * xx(i) + xoff : yyg(i) = sy * yy(i) + yoff
            Next i

            currentDrawMode = DrawModes.NodeElement
            PictureBox1.Invalidate()

            解析AToolStripMenuItem.Enabled = True
            ' The displacements and stresses belong to the previous model until it is analysed.
            表示編集EToolStripMenuItem.Enabled = False
        End If

    End Sub

    '実行 EXECUTE
    Private Sub 実行ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 実行EToolStripMenuItem.Click

        ' The order is required: bound needs the assembled tk, gauss consumes tk and tf in place,
        ' and output1 reads tu. Execute is disabled afterwards, so a fresh load is needed before
        ' the next run.
        maketk()          'make tk

        bound()           'treatment of constrained d.o.f.

        gauss()           'solve tk * u = tf for u

        output1()         'output 1

        表示編集EToolStripMenuItem.Enabled = True
        解析AToolStripMenuItem.Enabled = False
        MessageBox.Show("有限要素解析 終了")

    End Sub

    ' tk     : 全体剛性マトリックス
    ' tf     : 荷重ベクトル
    ' u     : 変位ベクトル
    ' np     : 節点の総数

    ' tk * u = tf for u   の解析

    'main (make tk)
    Private Sub maketk()
        ' Clears tk and tu over the first n freedoms, then adds each member's 4 by 4 stiffness at
        ' its joints' freedoms. Members sharing a joint accumulate into the same entries.
        Dim i As Integer, j As Integer, no As Integer
        Dim i1 As Integer, i2 As Integer, j1 As Integer, j2 As Integer
        Dim index(4) As Integer, c0 As Single, c1 As Single, e0 As Single, cs As Single, sn As Single, as1 As Single
        Dim a(4) As Single, ak(4, 4) As Single

        For i = 1 To n
            For j = 1 To n
                tk(i, j) = 0.0#
            Next j
            tu(i) = 0.0#
        Next i

        For no = 1 To ne

            i = ii(no) : j = jj(no)
            c0 = xx(j) - xx(i)
            c1 = yy(j) - yy(i)                                    '(5-9)
            ' e0 is the member length, cs and sn its direction cosines, and as1 = E*A/L its axial
            ' stiffness. The two end joints must have different coordinates, or e0 is zero.
            e0 = Math.Sqrt(c0 ^ 2 + c1 ^ 2)
            cs = c0 / e0
            sn = c1 / e0
            as1 = ee(no) * aa(no) / e0

            ' ak = as1 * a * a transposed with a = (c, s, -c, -s). For a horizontal member (c=1,
            ' s=0), ak(1,1) = ak(3,3) = EA/L, ak(1,3) = ak(3,1) = -EA/L, and every y term is zero.
            a(1) = cs : a(2) = sn
            a(3) = -a(1) : a(4) = -a(2)

            For i1 = 1 To 4
                For i2 = 1 To 4
                    ak(i1, i2) = a(i1) * a(i2) * as1
                Next i2
            Next i1

            ' Local entries 1 and 2 go to the start joint's x and y freedoms, and 3 and 4 to the
            ' end joint's.
            index(1) = 2 * i - 1 : index(2) = 2 * i
            index(3) = 2 * j - 1 : index(4) = 2 * j
            For i1 = 1 To 4
                j1 = index(i1)
                For i2 = 1 To 4
                    j2 = index(i2)
                    tk(j1, j2) = tk(j1, j2) + ak(i1, i2)
                Next i2
            Next i1

        Next no

    End Sub

    'sbroutine bound
    Public Sub bound()
        ' A constrained freedom gets a zeroed row and column, a 1 on the diagonal and a zero load,
        ' so its solved displacement is 0. Zeroing the column removes its coupling to other
        ' equations, which changes nothing because the prescribed displacement is zero.
        Dim i As Integer, j As Integer
        For i = 1 To n
            If ifix(i) <> 0 Then
                For j = 1 To n
                    tk(j, i) = 0.0#
                    tk(i, j) = 0.0#
                Next j
                tk(i, i) = 1.0#
                tf(i) = 0.0#
            End If
        Next i
    End Sub


    'sbroutine gauss solve
    Public Sub gauss()
        ' Gaussian elimination without pivoting, in place on tk and tf. For each pivot k, row k
        ' right of the diagonal and tf(k) are divided by the pivot, and the rows below are reduced
        ' using their column-k entries as multipliers. Each pivot must be nonzero, so the
        ' structure must be supported against rigid motion and every joint must carry stiffness or
        ' a constraint.
        Dim nn As Integer = n - 1
        Dim i As Integer, j As Integer
        Dim k As Integer, jk As Integer, f As Single

        For k = 1 To nn

            j = k + 1

            For i = j To n
                tk(k, i) = tk(k, i) / tk(k, k)
            Next i

            tf(k) = tf(k) / tk(k, k)

            ' tk(i, k) is left unchanged below the diagonal and read only as the multiplier. The
            ' columns left of j are never read again.
            For i = j To n
                For jk = j To n
                    tk(i, jk) = tk(i, jk) - tk(i, k) * tk(k, jk)
                Next jk
                tf(i) = tf(i) - tk(i, k) * tf(k)
            Next i

        Next k

        ' The last row is never normalised inside the loop, so it alone needs a division here.
        tu(n) = tf(n) / tk(n, n)

        ' Rows 1 to n-1 were normalised to a unit diagonal, so back substitution needs no
        ' division.
        For i = nn To 1 Step -1
            f = 0.0#
            j = i + 1
            For k = j To n
                f = f + tk(i, k) * tu(k)
            Next k
            tu(i) = tf(i) - f
        Next i

    End Sub

    'sbroutine output1
    Public Sub output1()
        ' Writes the report to Tr2D-Results.txt in the working directory, replacing any earlier
        ' file. It also tracks the largest resultant displacement and the largest signed stress
        ' and shows both on the status bar.
        Dim wk As String, i As Integer, j As Integer, eld As Single, elr As Single, elb As Single
        Dim i1 As Integer, j1 As Integer, emx As Single
        Dim dpx As Integer
        Dim ssx As Single, ssy As Single, elen As Single
        Dim dx As Single, dy As Single, disp As Single
        Dim sgmax As Single

        wk = "Tr2D-Results.txt"
        ' Closing file 1 first lets the number be reopened even if an earlier run left it open.
        FileClose(1)
        FileOpen(1, wk, OpenMode.Output)

        Print(1, "************************************************", vbCrLf)
        Print(1, "*       === 平面トラスの有限要素解析 ===       *", vbCrLf)
        Print(1, "*                    Ver.1.04 (2025/07)        *", vbCrLf)
        Print(1, "*      ==  DATE & TIME " & Now & " == " & Space(1) & "*", vbCrLf)
        Print(1, "*      == Copyright(C) 2025 A. N.          ==  *", vbCrLf)
        Print(1, "*                                              *", vbCrLf)
        Print(1, "************************************************", vbCrLf)
        Print(1, vbCrLf)


        Print(1, "File name ==> " & fname & Space(4), vbCrLf)
        Print(1, vbCrLf)
        Print(1, "総 節 点 数   = " & np, vbCrLf)
        Print(1, "総 要 素 数   = " & ne, vbCrLf)
        Print(1, "拘 束 節 点 数= " & nb, vbCrLf)
        Print(1, "荷 重 節 点 数= " & nf, vbCrLf)
        Print(1, vbCrLf)

        Print(1, " 節点         x座標         y座標", vbCrLf)

        ' Values passed as separate Print arguments are placed in successive print zones, which
        ' forms the columns.
        For i = 1 To np
            Print(1, Space(3) & i, Format(xx(i), "0.0000e+0"), Format(yy(i), "0.0000e+0"), vbCrLf)
        Next i

        Print(1, vbCrLf)

        Print(1, " 要素番号   Node1        Node2          ヤング率       断面積", vbCrLf)
        For i = 1 To ne
            Print(1, SPC(2), i, ii(i), jj(i), Format(ee(i), "0.0000e+0"), Format(aa(i), "0.0000e+0"), vbCrLf)
        Next i

        Print(1, vbCrLf)
        Print(1, vbCrLf)

        Print(1, " ======= 拘  束  条  件 =======", vbCrLf)
        Print(1, "節点番号   x拘束         y拘束", vbCrLf)
        ' Only joints with at least one nonzero flag are listed.
        For i = 1 To np
            If (ifix(2 * i - 1) <> 0) Or (ifix(2 * i) <> 0) Then
                Print(1, SPC(2), i, ifix(2 * i - 1), ifix(2 * i), vbCrLf)
            End If
        Next i

        Print(1, vbCrLf)
        Print(1, vbCrLf)

        Print(1, " ======= 荷  重  条  件 =======", vbCrLf)
        Print(1, "節点番号      x荷重         y荷重", vbCrLf)
        ' tf1 is used because tf was changed by bound and overwritten by gauss.
        For i = 1 To np
            If (tf1(2 * i - 1) <> 0) Or (tf1(2 * i) <> 0) Then
                Print(1, SPC(2), i, Format(tf1(2 * i - 1), "0.0000e+0"), Format(tf1(2 * i), "0.0000e+0"), vbCrLf)
            End If
        Next i

        Print(1, vbCrLf)
        Print(1, "   =======  変       位  =======", vbCrLf)
        Print(1, " 節点            u             v", vbCrLf)

        ' emx tracks the largest resultant displacement and dpx its joint; with >= a tie goes to
        ' the later joint.
        emx = 0.0#

        For i = 1 To np
            Print(1, Space(2) & i, Format(tu(2 * i - 1), "0.0000e+00"), Format(tu(2 * i), "0.0000e+00"), vbCrLf)
            disp = Math.Sqrt(tu(2 * i - 1) ^ 2 + tu(2 * i) ^ 2)
            If Math.Abs(disp) >= Math.Abs(emx) Then
                emx = disp : dpx = i
            End If
        Next i

        Print(1, vbCrLf)
        Print(1, vbCrLf)

        Print(1, " 要素番号      伸    び     軸   力      応    力", vbCrLf)
        ' sgmax starts far below any stress so the first member sets it, and j keeps the member of
        ' the largest signed stress. Tension is positive, and with >= a tie goes to the later
        ' member.
        sgmax = -1.0E+20
        For i = 1 To ne
            ' The differences are end minus start, as in maketk.
            i1 = ii(i) : j1 = jj(i)
            elb = tu(2 * j1 - 1) - tu(2 * i1 - 1)     'delta u
            elr = tu(2 * j1) - tu(2 * i1)            'delta v
            dx = xx(j1) - xx(i1)
            dy = yy(j1) - yy(i1)
            elen = Math.Sqrt(dx ^ 2 + dy ^ 2)
            ssx = dx / elen
            ssy = dy / elen
            ' The elongation is the relative end displacement projected on the member axis, and is
            ' positive when the member lengthens. The axial force is EA/L times it, and the stress
            ' is force over area. For L=2, E=2e5, A=100 and a relative axial movement of 0.001:
            ' force = 1e7*0.001 = 1e4 and stress = 100.
            eld = elb * ssx + elr * ssy                             '伸び
            elb = eld * ee(i) * aa(i) / elen '軸力
            sigma(i) = elb / aa(i) ' 応力
            If sigma(i) >= sgmax Then
                sgmax = sigma(i)
                j = i
            End If
            Print(1, SPC(2), i, Format(eld, "0.0000e+00"), Format(elb, "0.0000e+00"), Format(sigma(i), "0.0000e+00"), vbCrLf)

        Next i
        Print(1, vbCrLf)
        Print(1, "*************************************************", vbCrLf)
        Print(1, SPC(2), name0, SPC(3), Now(), vbCrLf)
        Print(1, "*************************************************", vbCrLf)

        FileClose(1)


        ' 外部テキスト表示
        Dim hideExists As Boolean = My.Computer.FileSystem.FileExists("c:\Program files\hidemaru\hidemaru.exe")
        Dim stt As String = Environ("windir")
        Dim s1 As String = CStr(InStr(stt, "\"))
        Dim s2 As String = Mid(stt, 1, s1 - 1)

        '操作しているOSがWindows NTかどうか調べる
        If Environ("OS") = "Windows_NT" Then

            Dim s As String = s2 & "\Windows\System32\notepad "
        Else

            Dim s As String = s2 & "\Windows\System32\notepad "
        End If

        ' Shows the largest stress with its member number and the largest resultant displacement
        ' with its joint number.
        ToolStripStatusLabel1.Text = "■最大応力 = " + Format(sgmax, "0.000E+00") & " (要素番号 " & j & " ) ,  ■最大(合成)変位 = " + Format(emx, "0.000E+00") & " (節点番号 " & dpx & " ) "


    End Sub

    ''' <summary>
    ''' Magnifies the displacements so the largest component becomes 8% of dxy, then maps the moved
    ''' joints with the load-time scale and draws the members dotted. For dxy=4 and a largest |tu|
    ''' of 0.002, ds = 0.32/0.002 = 160. us starts negative so the first absolute value replaces it.
    ''' </summary>
    Private Sub DrawDeformedShape(g As Graphics)
        Dim xg(ndmax) As Single, yg(ndmax) As Single
        Dim xs(ndmax) As Single, ys(ndmax) As Single
        Dim blackPen As Pen = New Pen(Color.Black, 2)
        Dim us As Single = -10000.0
        Dim d As Single, ds As Single
        Dim i As Integer, j As Integer
        Dim x3 As Single, y3 As Single, x4 As Single, y4 As Single

        For i = 1 To 2 * np
            d = Math.Abs(tu(i))
            If d > us Then us = d
        Next i

        ' 最大変形を0との比較にならないように調整（計算エラー対策）
        If us = 0 Then
            ds = 1.0# ' 変形がない場合は係数1
        Else
            ds = 0.08 * dxy / us
        End If

        For i = 1 To np
            xs(i) = 0 : ys(i) = 0
        Next

        For i = 1 To np
            xs(i) = xx(i) + ds * tu(2 * i - 1)
            ys(i) = yy(i) + ds * tu(2 * i)
            xg(i) = sx * xs(i) + xoff
            yg(i) = sy * ys(i) + yoff
        Next i


        Dim dashPen As New Pen(Color.Red, 2)
        dashPen.DashStyle = Drawing2D.DashStyle.Dot

        ' トラスを描く
        For j = 1 To ne
            x3 = xg(ii(j)) : y3 = yg(ii(j))
            x4 = xg(jj(j)) : y4 = yg(jj(j))

            g.DrawLine(dashPen, x3, y3, x4, y4)
        Next j
        dashPen.Dispose() : blackPen.Dispose()

    End Sub

    ''' <summary>
    ''' Draws joint and member numbers, members, load arrows and support triangles. Arrow and
    ''' triangle shapes are built in model units scaled by dxy and then mapped with sx, sy, xoff,
    ''' yoff, so their size follows the model rather than the window.
    ''' </summary>
    Private Sub DrawNodeElement(g As Graphics)
        Dim xm As Single
        Dim p As Pen = New Pen(Color.Black, 2)
        Dim fontSize As Single = 0.009 * PictureBox1.Width   ' フォント　
        Dim i As Integer, j As Integer
        Dim no As Integer
        Dim x1 As Single, y1 As Single, x2 As Single, y2 As Single
        Dim x3 As Single, y3 As Single, x4 As Single, y4 As Single
        Dim fmax As Single, b As Single, xA(2) As Single, yA(2) As Single, xB(2) As Single, yB(2) As Single
        Dim fp As Single, fxx As Single, fyy As Single


        For i = 1 To np
            g.DrawString(Str(i), myfont1, Brushes.Black, xxg(i), yyg(i))
        Next i

        ' 要素を描く　要素番号も描く
        For i = 1 To ne
            x3 = xxg(ii(i)) : y3 = yyg(ii(i))
            x4 = xxg(jj(i)) : y4 = yyg(jj(i))

            x1 = (x3 + x4) / 2 : y1 = (y3 + y4) / 2

            g.DrawLine(p, x3, y3, x4, y4)

            g.DrawString(Str(i), myfont1, Brushes.Blue, x1, y1)

            ' 要素番号位置
            xm = x1
            If i >= 10 And i < 100 Then
                fontSize = 0.011 * PictureBox1.Width   ' フォント　
                xm = x1 * 1.01
            End If
            If i >= 100 And i < ndmax Then
                fontSize = 0.013 * PictureBox1.Width   ' フォント　
                xm = xm * 1
            End If

        Next i

        ' 　荷重
        ' 初期化
        fmax = 0.0#

        ' fmax is the largest absolute load component, so the largest component draws exactly b
        ' long.
        For i = 1 To nf
            no = fxyno(i) : fxx = tf1(2 * no - 1) : fyy = tf1(2 * no)
            If Math.Abs(fxx) > fmax Then fmax = Math.Abs(fxx)
            If Math.Abs(fyy) > fmax Then fmax = Math.Abs(fyy)
        Next i


        ' Arrow length is 7% of dxy, so 0.28 for dxy=4. A load of (0, -10) with fmax=10 draws from
        ' the joint to 0.28 below it.
        b = 0.07 * dxy
        Dim hPen As New Pen(Color.Red, 2)
        ' 荷重を描く
        For i = 1 To nf
            no = fxyno(i) : fxx = tf1(2 * no - 1) : fyy = tf1(2 * no)
            x3 = xx(no) : y3 = yy(no)

            ' 荷重線終点
            x4 = x3 + b * fxx / fmax
            y4 = y3 + b * fyy / fmax


            ' The two barbs run 0.35*b back from the head at plus and minus 15 degrees (pi/12)
            ' around the load direction.
            fp = Math.Atan2(fyy, fxx) ' 方向
            ' 三角
            xA(1) = x4 - 0.35 * b * Math.Cos(fp + 3.14159 / 12) ' 第１点
            yA(1) = y4 - 0.35 * b * Math.Sin(fp + 3.14159 / 12) ' 第１点

            xA(2) = x4 - 0.35 * b * Math.Cos(fp - 3.14159 / 12) ' 第２点
            yA(2) = y4 - 0.35 * b * Math.Sin(fp - 3.14159 / 12) ' 第２点

            '　変換
            x1 = x3 * sx + xoff
            y1 = y3 * sy + yoff

            x2 = x4 * sx + xoff
            y2 = y4 * sy + yoff

            xB(1) = xA(1) * sx + xoff
            yB(1) = yA(1) * sy + yoff

            xB(2) = xA(2) * sx + xoff
            yB(2) = yA(2) * sy + yoff
            ' ================================

            ' 荷重線
            g.DrawLine(hPen, x1, y1, x2, y2)
            ' 三角
            g.DrawLine(hPen, x2, y2, xB(1), yB(1))
            g.DrawLine(hPen, x2, y2, xB(2), yB(2))

        Next
        p.Dispose() : hPen.Dispose()

        ' Support triangles use sides of 2% of dxy.
        b = 0.02 * dxy


        ' 拘束条件

        For i = 1 To np
            ' Each triangle has its apex at the joint and its other corners at plus and minus 20
            ' degrees (pi/9): x supports open towards negative x and y supports open downward.
            j = ifix(2 * i - 1) ' x
            Dim k As Integer = ifix(2 * i) ' y

            ' x方向拘束（左向き三角形）
            If j = 1 Then
                x3 = xx(i) : y3 = yy(i)
                x4 = x3 - b * Math.Cos(3.14159 / 9)   ' 20度
                y4 = y3 + b * Math.Sin(3.14159 / 9)   ' 20度

                x1 = x3 - b * Math.Cos(3.14159 / 9)   ' 20度
                y1 = y3 - b * Math.Sin(3.14159 / 9)   ' 20度

                ' 座標変換
                xA(1) = x3 * sx + xoff
                yA(1) = y3 * sy + yoff

                xA(2) = x4 * sx + xoff
                yA(2) = y4 * sy + yoff

                xB(1) = x1 * sx + xoff
                yB(1) = y1 * sy + yoff

                ' 描画
                g.DrawLine(Pens.Blue, xA(1), yA(1), xA(2), yA(2))
                g.DrawLine(Pens.Blue, xA(2), yA(2), xB(1), yB(1))
                g.DrawLine(Pens.Blue, xB(1), yB(1), xA(1), yA(1))
            End If

            ' y方向拘束（下向き三角形）
            If k = 1 Then
                x3 = xx(i) : y3 = yy(i)
                x4 = x3 + b * Math.Sin(3.14159 / 9)   ' 20度
                y4 = y3 - b * Math.Cos(3.14159 / 9)   ' 20度

                x1 = x3 - b * Math.Sin(3.14159 / 9)   ' 20度
                y1 = y3 - b * Math.Cos(3.14159 / 9)   ' 20度

                ' 座標変換
                xA(1) = x3 * sx + xoff
                yA(1) = y3 * sy + yoff

                xA(2) = x4 * sx + xoff
                yA(2) = y4 * sy + yoff

                xB(1) = x1 * sx + xoff
                yB(1) = y1 * sy + yoff

                ' 描画
                g.DrawLine(Pens.Blue, xA(1), yA(1), xA(2), yA(2))
                g.DrawLine(Pens.Blue, xA(2), yA(2), xB(1), yB(1))
                g.DrawLine(Pens.Blue, xB(1), yB(1), xA(1), yA(1))
            End If
        Next i

    End Sub


    ''' <summary>
    ''' Colours each member by its stress, normalised between the minimum and maximum into ten bins.
    ''' It labels the extreme members and draws a colour bar. For a range of -50 to 50, a stress of
    ''' 20 normalises to 0.7 and takes bin 7, and the maximum gives 10, which is clamped to bin 9.
    ''' </summary>
    Private Sub DrawTrussStress(g As Graphics)

        Dim i As Integer

        ' The scan starts from member 1, so ne must be at least 1, and ties keep the earlier
        ' member.
        Dim maxStress As Single = sigma(1)
        Dim minStress As Single = sigma(1)
        Dim maxElement As Integer = 1
        Dim minElement As Integer = 1

        For i = 2 To ne
            If sigma(i) > maxStress Then
                maxStress = sigma(i)
                maxElement = i
            End If
            If sigma(i) < minStress Then
                minStress = sigma(i)
                minElement = i
            End If
        Next

        ' Equal extremes, including a single member, would make stressRange zero below. So a
        ' message is drawn instead, and the plain model drawn before stays visible.
        If maxStress = minStress Then
            g.DrawString("すべての要素が同じ応力値です。", New Font("Arial", 10, FontStyle.Italic), Brushes.Red, 10, 10)
            Exit Sub
        End If

        Dim colors As Color() = {
        Color.Blue, Color.DeepSkyBlue, Color.Cyan, Color.SpringGreen, Color.LimeGreen,
        Color.Yellow, Color.Orange, Color.OrangeRed, Color.Red, Color.DarkRed
    }

        Dim stressPens(9) As Pen
        For i = 0 To 9
            stressPens(i) = New Pen(colors(i), 3)
        Next

        Dim stressRange As Single = maxStress - minStress

        ' トラスを描く
        For i = 1 To ne
            Dim normalized As Single = (sigma(i) - minStress) / stressRange
            Dim colorIndex As Integer = Math.Min(9, Math.Max(0, CInt(Math.Floor(normalized * 10))))

            Dim x1 As Single = xxg(ii(i)), y1 As Single = yyg(ii(i))
            Dim x2 As Single = xxg(jj(i)), y2 As Single = yyg(jj(i))

            g.DrawLine(stressPens(colorIndex), x1, y1, x2, y2)

            ' 最大・最小要素に文字表示
            If i = maxElement Then
                g.DrawString(Str(i) & " (Max)", myfont1, Brushes.Blue, (x1 + x2) / 2, (y1 + y2) / 2)
            ElseIf i = minElement Then
                g.DrawString(Str(i) & " (Min)", myfont1, Brushes.Blue, (x1 + x2) / 2, (y1 + y2) / 2)
            Else
                g.DrawString(Str(i), myfont1, Brushes.Blue, (x1 + x2) / 2, (y1 + y2) / 2)
            End If
        Next


        ' 節点も描く
        For i = 1 To np
            Dim xN As Single = xxg(i), yN As Single = yyg(i)
            g.DrawEllipse(New Pen(Color.Black, 1.5F), xN - 4, yN - 4, 8, 8)
        Next

        '==== 以下、カラーバー描画 =====

        Dim barX As Integer = 20  ' バーの開始位置X
        Dim barY As Integer = 20  ' バーの開始位置Y
        Dim barWidth As Integer = 20
        Dim barHeight As Integer = 10
        ' The labels run from minStress at the bottom swatch to maxStress at the top in nine equal
        ' steps.
        Dim stressStep As Single = stressRange / 9

        For i = 0 To 9
            ' Swatches are listed from the top, so the first drawn uses colour 9, the highest
            ' stress.
            Dim index As Integer = 9 - i ' 上から高応力
            g.FillRectangle(New SolidBrush(colors(index)), barX, barY + i * (barHeight + 4), barWidth, barHeight)

            ' ラベル（応力値）
            Dim value As Single = minStress + index * stressStep
            g.DrawString(Format(value, "0.000E+00"), New Font("Arial", 8), Brushes.Black, barX + barWidth + 5, barY + i * (barHeight + 4) - 3)
        Next

        ' 凡例タイトル
        g.DrawString("σ [Stress]", New Font("Arial", 9, FontStyle.Bold), Brushes.Black, barX, barY - 18)

    End Sub


    Private Sub 終了EToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 終了EToolStripMenuItem.Click
        End
    End Sub


    ''' <summary>
    ''' Both menus stay disabled until a file is read.
    ''' </summary>
    Private Sub Form1_Load(sender As Object, e As EventArgs) Handles Me.Load
        '最初は解析ボタン隠す
        解析AToolStripMenuItem.Enabled = False
        表示編集EToolStripMenuItem.Enabled = False
    End Sub


    Private Sub 変形図ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 変形図ToolStripMenuItem.Click
        currentDrawMode = DrawModes.DeformedShape
        PictureBox1.Invalidate()
    End Sub

    Private Sub 要素応力SToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 要素応力SToolStripMenuItem.Click
        currentDrawMode = DrawModes.TrussStress
        PictureBox1.Invalidate()
    End Sub

    ' マウスドラッグ開始
    Private Sub PictureBox1_MouseDown(sender As Object, e As MouseEventArgs) Handles PictureBox1.MouseDown
        If e.Button = MouseButtons.Left Then
            startDragPoint = e.Location
            isDragging = True
        End If
    End Sub


    ' マウスドラッグ中　　表示文字
    Private Sub PictureBox1_MouseMove(sender As Object, e As MouseEventArgs) Handles PictureBox1.MouseMove
        ' The movement since the previous event is added and the start point moved, so panning
        ' accumulates step by step.
        If isDragging Then
            offsetX += e.X - startDragPoint.X
            offsetY += e.Y - startDragPoint.Y
            startDragPoint = e.Location
            PictureBox1.Invalidate()
            Exit Sub
        End If


        ' マウス移動時に節点や要素にカーソルが近づいたらツールチップ表示する
        Dim mouseX As Single = (e.X - offsetX) / zoom
        Dim mouseY As Single = (e.Y - offsetY) / zoom

        ' スケールを考慮した許容距離
        Dim nodeTolerance As Single = 10.0 / zoom
        Dim elementTolerance As Single = 10.0 / zoom

        Dim showTooltip As Boolean = False
        Dim tooltipText As String = ""


        ' ノードの近くにカーソルがあるかチェック（大まかな範囲内）
        For i = 1 To np
            Dim dx As Single = mouseX - xxg(i)
            Dim dy As Single = mouseY - yyg(i)
            If CSng(Math.Sqrt(dx * dx + dy * dy)) < nodeTolerance Then
                Dim ux As Single = tu(2 * i - 1)
                Dim vy As Single = tu(2 * i)
                tooltipText = $"節点 {i} : ux = {ux:0.000E+00}, vy = {vy:0.000E+00}"
                showTooltip = True
                Exit For
            End If
        Next

        ' 要素の近くにカーソルがあるかチェック（大まかな範囲内）
        If Not showTooltip Then
            For i = 1 To ne
                Dim x1 As Single = xxg(ii(i)), y1 As Single = yyg(ii(i))
                Dim x2 As Single = xxg(jj(i)), y2 As Single = yyg(jj(i))
                Dim midX As Single = (x1 + x2) / 2
                Dim midY As Single = (y1 + y2) / 2
                Dim dxm As Single = mouseX - midX
                Dim dym As Single = mouseY - midY
                If CSng(Math.Sqrt(dxm * dxm + dym * dym)) < elementTolerance Then
                    tooltipText = $"要素 {i} : σ = {sigma(i):0.000E+00}"
                    showTooltip = True
                    Exit For
                End If
            Next
        End If

        ' ツールチップ表示処理
        If showTooltip Then
            ' An empty text removes the tooltip.
            ToolTip1.SetToolTip(PictureBox1, tooltipText)
        Else
            ToolTip1.SetToolTip(PictureBox1, "")
        End If

    End Sub

    ' マウスドラッグ終了
    Private Sub PictureBox1_MouseUp(sender As Object, e As MouseEventArgs) Handles PictureBox1.MouseUp
        isDragging = False
    End Sub

    ' マウスクリックでデフォルトスケールにする
    Private Sub PictureBox1_MouseClick(sender As Object, e As MouseEventArgs) Handles PictureBox1.MouseClick
        If e.Button = MouseButtons.Middle Then ' 中クリック
            zoom = 1.0F
            offsetX = 0
            offsetY = 0
            PictureBox1.Invalidate() ' 再描画
        End If
    End Sub

    ''' <summary>
    ''' Keeps the point under the cursor fixed: new offset = pt - (pt - old offset) * zoom ratio.
    ''' With pt = 200, offset 0 and zoom going from 1 to 1.1, the offset becomes -20, and 200*1.1 -
    ''' 20 = 200. CInt rounding can let the point drift by up to a pixel.
    ''' </summary>
    Private Sub PictureBox1_MouseWheel(sender As Object, e As MouseEventArgs) Handles PictureBox1.MouseWheel
        Dim oldZoom As Single = zoom

        If e.Delta > 0 Then
            zoom *= 1.1F
        Else
            zoom /= 1.1F
        End If

        Dim pt As Point = e.Location ' マウス位置（PictureBox内での位置）

        offsetX = CInt(pt.X - (pt.X - offsetX) * (zoom / oldZoom))
        offsetY = CInt(pt.Y - (pt.Y - offsetY) * (zoom / oldZoom))

        PictureBox1.Invalidate()
    End Sub

    Private Sub 要素番号表示ToolStripMenuItem_Click(sender As Object, e As EventArgs)
        nodeflag = 0 : elmflag = 1
    End Sub

    Private Sub 番号非表示ToolStripMenuItem_Click_1(sender As Object, e As EventArgs)
        nodeflag = 0 : elmflag = 0
    End Sub

    ' クリップボードコピーを作成します。
    Private Sub コピーCToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles コピーCToolStripMenuItem.Click
        ' Captures the picture box as currently shown, with its pan and zoom, into a new bitmap
        ' for the clipboard.
        Dim bmp As New Bitmap(PictureBox1.Width, PictureBox1.Height)
        PictureBox1.DrawToBitmap(bmp, New Rectangle(0, 0, bmp.Width, bmp.Height))
        Clipboard.SetImage(bmp)
        MessageBox.Show("図をクリップボードにコピーしました。", "完了", MessageBoxButtons.OK, MessageBoxIcon.Information)
    End Sub


    ' バージョン表示
    Private Sub Ver表示VToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles Ver表示VToolStripMenuItem.Click
        My.Forms.Version.Show()
    End Sub

    '　縮小際　自動再描画
    Private Sub Form1_Resize(sender As Object, e As EventArgs) Handles MyBase.Resize
        ' The cached pixel positions keep the mapping computed at load time, so resizing redraws
        ' at the same pixel positions.
        PictureBox1.Invalidate()
    End Sub


End Class
