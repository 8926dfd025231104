''' <summary>
''' One test for each thing a user does: frmMain runs as Sub Main starts it, menus are clicked through their
''' MenuItems, drags raise panel1's own mouse events, modal dialogs are answered from a timer as a user
''' would, and results are read from what panel1 paints, the title, the status bar or the file written.
''' </summary>
Public Class frmMainTests

    ''' <summary>
    ''' Written on the form's thread by the ThreadException handler or by Drive, and read on the
    ''' test thread only after Join returns. xUnit makes a new instance for each test, so each run
    ''' starts with Nothing.
    ''' </summary>
    Private failure As Exception

    ''' <summary>Runs frmMain.Main on a thread of its own, hands the form to body once it shows, then closes it.</summary>
    Private Sub RunMain(ByVal body As Action(Of GraphVB.frmMain))
        Dim t As New Thread(
            Sub()
                ' With a handler attached, an exception thrown inside an event handler on this
                ' thread is passed here instead of showing the standard error dialog, which would
                ' block until someone closed it.
                AddHandler Application.ThreadException, Sub(s, e) failure = e.Exception
                ' The timer is made on this thread before Main runs, so its first tick comes only
                ' once messages are pumped here, and by then the form can be found among the open
                ' forms.
                WhenShown(Function(o) TypeOf o Is GraphVB.frmMain, Sub(f) Drive(CType(f, GraphVB.frmMain), body))
                GraphVB.frmMain.Main()
            End Sub)
        ' Must be set before Start; Windows Forms and its dialogs need a single-threaded
        ' apartment.
        t.SetApartmentState(ApartmentState.STA)
        t.Start()
        ' If the body hangs or the form is never closed, the Join gives up after 60 seconds and
        ' the test fails instead of waiting forever.
        Assert.True(t.Join(60000), "the program did not end")
        ' Failures on the form's thread, including Assert failures in the body, are raised again
        ' here because xUnit only sees exceptions on the test thread; the original stays as
        ' InnerException.
        If failure IsNot Nothing Then Throw New Exception("in the form: " & failure.Message, failure)
    End Sub

    ''' <summary>
    ''' Runs on the form's thread from a timer tick. Catching everything keeps a failed assertion
    ''' from escaping the tick, and the form is closed whether the body passed or not so that the
    ''' program can end and the Join in RunMain returns.
    ''' </summary>
    Private Sub Drive(ByVal f As GraphVB.frmMain, ByVal body As Action(Of GraphVB.frmMain))
        Try
            body(f)
        Catch ex As Exception
            failure = ex
        End Try
        ' Skipped when the body has already disposed the form, as the Exit test does.
        If Not f.IsDisposed Then f.Close()
    End Sub

    ''' <summary>Acts on the first open form that fits, as soon as it shows.</summary>
    Private Shared Sub WhenShown(ByVal fits As Func(Of Form, Boolean), ByVal act As Action(Of Form))
        ' Polls every 100 ms because a Windows Forms timer keeps ticking inside a modal dialog's
        ' message loop; that is how a dialog opened by a blocking PerformClick gets answered
        ' before the click returns.
        Dim tm As New Windows.Forms.Timer With {.Interval = 100}
        AddHandler tm.Tick,
            Sub()
                Dim found = Application.OpenForms.OfType(Of Form)().FirstOrDefault(fits)
                If found Is Nothing Then Exit Sub
                ' Stopped before act so that a slow act, or a dialog act opens, cannot let a
                ' second tick act on the same form again.
                tm.Stop()
                act(found)
            End Sub
        tm.Start()
    End Sub

    ''' <summary>Answers the next modal dialog with act.</summary>
    Private Shared Sub Answer(ByVal act As Action(Of Form))
        ' Only a form shown with ShowDialog has Modal set. Callers set this up before the click or
        ' drag that opens the dialog, since that call does not return until the dialog closes.
        WhenShown(Function(o) o.Modal, act)
    End Sub

    ''' <summary>Presses the dialog's button that reads caption.</summary>
    Private Shared Sub Press(ByVal dlg As Form, ByVal caption As String)
        ' Ampersands marking access keys are dropped before comparing, so "OK" matches "&OK";
        ' Single throws unless exactly one button among the dialog's direct controls has that
        ' caption.
        dlg.Controls.OfType(Of Button)().Single(Function(b) b.Text.Replace("&", "") = caption).PerformClick()
    End Sub

    ''' <summary>In a file dialog filtered to *.xvb, types path as the file name and presses the button.</summary>
    Private Shared Sub ChooseFile(ByVal dlg As Form, ByVal path As String, ByVal caption As String)
        ' Checks that some combo box shows the *.xvb filter, then types into the one box whose
        ' type is exactly ComboBox with DropDown style. The exact type test leaves out boxes of
        ' derived types, and Single throws if none or several fit.
        Dim boxes = dlg.Controls.OfType(Of ComboBox)()
        Assert.Contains(boxes, Function(b) b.Text.Contains("(*.xvb)"))
        boxes.Single(Function(b) b.GetType() Is GetType(ComboBox) AndAlso b.DropDownStyle = ComboBoxStyle.DropDown).Text = path
        Press(dlg, caption)
    End Sub

    Private Shared Sub Mouse(ByVal f As GraphVB.frmMain, ByVal handler As String, ByVal x As Integer, ByVal y As Integer)
        ' OnMouseDown and its kin are protected members of Control, so they are reached by
        ' reflection. Calling them on panel1 raises the panel's mouse events with the left button
        ' and one click, without moving the real cursor.
        Dim raise = GetType(Control).GetMethod(handler, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
        raise.Invoke(f.panel1, {New MouseEventArgs(MouseButtons.Left, 1, x, y, 0)})
    End Sub

    Private Shared Sub Drag(ByVal f As GraphVB.frmMain, ByVal x1 As Integer, ByVal y1 As Integer, ByVal x2 As Integer, ByVal y2 As Integer)
        ' Exactly one move, to the release point, comes between press and release, so the handlers
        ' see no intermediate position.
        Mouse(f, "OnMouseDown", x1, y1)
        Mouse(f, "OnMouseMove", x2, y2)
        Mouse(f, "OnMouseUp", x2, y2)
    End Sub

    Private Shared Function Canvas(ByVal f As GraphVB.frmMain) As Bitmap
        ' DrawToBitmap has panel1 paint itself into an off-screen bitmap, so the result holds what
        ' the panel's paint code draws, not what was drawn straight onto the screen.
        Dim bmp As New Bitmap(f.panel1.Width, f.panel1.Height)
        f.panel1.DrawToBitmap(bmp, New Rectangle(Point.Empty, bmp.Size))
        Return bmp
    End Function

    ''' <summary>Whether col stands at (x, y) or a pixel beside it.</summary>
    Private Shared Function Has(ByVal bmp As Bitmap, ByVal x As Integer, ByVal y As Integer, ByVal col As Color) As Boolean
        ' Looks at the 3 by 3 block around (x, y) so a line one pixel off still counts; the point
        ' must lie at least one pixel inside the bitmap or GetPixel throws. ARGB values are
        ' compared because Color equality also compares names, so Color.Blue never equals a pixel
        ' read back.
        For dy = -1 To 1
            For dx = -1 To 1
                If bmp.GetPixel(x + dx, y + dy).ToArgb() = col.ToArgb() Then Return True
            Next
        Next
        Return False
    End Function

    ''' <summary>Checks that blue touches the middle of each side of the box from (20, 20) to (120, 80); returns the canvas.</summary>
    Private Shared Function BlueInBox(ByVal f As GraphVB.frmMain) As Bitmap
        Dim bmp = Canvas(f)
        ' The box runs 20 to 120 across and 20 to 80 down, so the side midpoints are top (70, 20),
        ' left (20, 50), right (120, 50) and bottom (70, 80).
        For Each p In {New Point(70, 20), New Point(20, 50), New Point(120, 50), New Point(70, 80)}
            Assert.True(Has(bmp, p.X, p.Y, Color.Blue), p.ToString())
        Next
        Return bmp
    End Function

    ''' <summary>The pixels inside the border that differ from the canvas background.</summary>
    Private Shared Function Inked(ByVal f As GraphVB.frmMain) As List(Of Point)
        Dim bmp = Canvas(f)
        Dim found As New List(Of Point)
        ' A two-pixel margin is skipped on each side, so for a 300 by 200 panel x runs 2 to 297
        ' and y 2 to 197; any pixel there unlike BackColor counts.
        For y = 2 To bmp.Height - 3
            For x = 2 To bmp.Width - 3
                If bmp.GetPixel(x, y).ToArgb() <> f.panel1.BackColor.ToArgb() Then found.Add(New Point(x, y))
            Next
        Next
        Return found
    End Function

    Private Shared Function TempFile() As String
        ' A fresh GUID name keeps tests from sharing a file, and the .xvb extension matches the
        ' filter ChooseFile checks for.
        Return Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString() & ".xvb")
    End Function

    <Fact>
    Public Sub Start_ChecksLineAndBlueOnAnEmptyCanvasFillingTheWindow()
        RunMain(Sub(f)
            Assert.True(f.Visible)
            Assert.True(f.mnuGrLine.Checked)
            Assert.False(f.mnuGrRect.Checked Or f.mnuGrEllipse.Checked Or f.mnuGrText.Checked)
            Assert.True(f.mnuColorBlue.Checked)
            ' The status text is the ToString form of Color.Blue, as the colour test also checks
            ' for each colour.
            Assert.Equal("Color [Blue]", f.statusBar1.Text)
            ' Equal sizes show the panel fills the client area.
            Assert.Equal(f.ClientSize, f.panel1.Size)
            Assert.Empty(Inked(f))
        End Sub)
    End Sub

    <Fact>
    Public Sub Line_RubberBandFollowsTheMouseAndTheLineJoinsPressAndRelease()
        RunMain(Sub(f)
            Mouse(f, "OnMouseDown", 20, 20)
            Mouse(f, "OnMouseMove", 120, 80)
            ' The rubber band is checked while the button is still down, by copying the panel's
            ' area from the screen, so the window must be visible and uncovered. It is looked for
            ' in white at (70, 50), the midpoint of (20, 20) to (120, 80).
            Dim screen As New Bitmap(f.panel1.Width, f.panel1.Height)
            Using g = Graphics.FromImage(screen)
                g.CopyFromScreen(f.panel1.PointToScreen(Point.Empty), Point.Empty, screen.Size)
            End Using
            Assert.True(Has(screen, 70, 50, Color.White))
            Mouse(f, "OnMouseUp", 120, 80)
            Dim bmp = Canvas(f)
            Assert.True(Has(bmp, 20, 20, Color.Blue))
            Assert.True(Has(bmp, 70, 50, Color.Blue))
            Assert.True(Has(bmp, 120, 80, Color.Blue))
            ' (70, 30) is off the line, which crosses x 70 only at y 50.
            Assert.False(Has(bmp, 70, 30, Color.Blue))
        End Sub)
    End Sub

    <Fact>
    Public Sub Rectangle_SpansTheCornersOfADragBackwards()
        RunMain(Sub(f)
            f.mnuGrRect.PerformClick()
            Assert.True(f.mnuGrRect.Checked)
            Assert.False(f.mnuGrLine.Checked)
            ' The drag runs from bottom right to top left, yet the outline must land on the same
            ' box as a forward drag; an empty centre at (70, 50) shows it is unfilled.
            Drag(f, 120, 80, 20, 20)
            Assert.False(Has(BlueInBox(f), 70, 50, Color.Blue))
        End Sub)
    End Sub

    <Fact>
    Public Sub Ellipse_FillsTheBoxBetweenThePoints()
        RunMain(Sub(f)
            f.mnuGrEllipse.PerformClick()
            Drag(f, 20, 20, 120, 80)
            ' Has at (21, 21) looks at 20 to 22 each way, the box's top-left corner, which an
            ' ellipse inside the box does not reach but a rectangle outline would.
            Assert.False(Has(BlueInBox(f), 21, 21, Color.Blue))
        End Sub)
    End Sub

    <Fact>
    Public Sub Text_OkDrawsAtTheBoxTopLeftAndCancelDrawsNothing()
        RunMain(Sub(f)
            f.mnuGrText.PerformClick()
            ' The dialog opened by the drag is answered by the queued Cancel, and nothing may be
            ' drawn.
            Answer(Sub(dlg) Press(dlg, "キャンセル(C)"))
            Drag(f, 40, 30, 200, 70)
            Assert.Empty(Inked(f))

            Answer(Sub(dlg)
                CType(dlg, GraphVB.frmTextBox).TextBox1.Text = "HW"
                Press(dlg, "OK")
            End Sub)
            Drag(f, 40, 30, 200, 70)
            Dim ink = Inked(f)
            ' The drag box runs from (40, 30) to (200, 70), so the text's left and top edges must
            ' fall within a few pixels of its top-left corner.
            Assert.InRange(ink.Min(Function(p) p.X), 40, 50)
            Assert.InRange(ink.Min(Function(p) p.Y), 30, 45)
            ' The box is 40 high, so the capitals stand well over 20 pixels tall.
            Assert.True(ink.Max(Function(p) p.Y) - ink.Min(Function(p) p.Y) > 20)
            Dim bmp = Canvas(f)
            ' At least one inked pixel is exactly blue, the colour still selected.
            Assert.Contains(ink, Function(p) bmp.GetPixel(p.X, p.Y).ToArgb() = Color.Blue.ToArgb())
        End Sub)
    End Sub

    <Fact>
    Public Sub Text_AClickWithoutAVerticalDragIsKeptAndPaints()
        RunMain(Sub(f)
            f.mnuGrText.PerformClick()
            Answer(Sub(dlg) Press(dlg, "OK"))
            ' Press and release at the same point give a box of zero size, and the text must still
            ' be kept and painted.
            Drag(f, 40, 30, 40, 30)
            Assert.NotEmpty(Inked(f))
        End Sub)
    End Sub

    <Fact>
    Public Sub Colour_ChecksOnlyTheChosenItemNamesItAndDrawsTheNextShapeInIt()
        RunMain(Sub(f)
            Dim items = {f.mnuColorRed, f.mnuColorGreen, f.mnuColorBlue}
            Dim cols = {Color.Red, Color.Green, Color.Blue}
            ' Each colour gets its own horizontal line, at y 20, 40 and 60, whose midpoint (70, y)
            ' must be in that colour; the inner loop checks that only item i is checked.
            For i = 0 To 2
                items(i).PerformClick()
                For j = 0 To 2
                    Assert.Equal(i = j, items(j).Checked)
                Next
                Assert.Equal(cols(i).ToString(), f.statusBar1.Text)
                Drag(f, 20, 20 + 20 * i, 120, 20 + 20 * i)
                Assert.True(Has(Canvas(f), 70, 20 + 20 * i, cols(i)), cols(i).ToString())
            Next
        End Sub)
    End Sub

    <Fact>
    Public Sub New_EmptiesTheCanvasAndSetsLineAndBlueAgain()
        RunMain(Sub(f)
            f.mnuGrRect.PerformClick()
            f.mnuColorRed.PerformClick()
            Drag(f, 20, 20, 120, 80)
            f.mnuFileNew.PerformClick()
            Assert.Empty(Inked(f))
            Assert.True(f.mnuGrLine.Checked And f.mnuColorBlue.Checked)
            Assert.False(f.mnuGrRect.Checked Or f.mnuColorRed.Checked)
            Assert.Equal("Color [Blue]", f.statusBar1.Text)
        End Sub)
    End Sub

    <Fact>
    Public Sub Save_WritesAllShapesWithTheSoapFormatterAndTitlesTheWindow()
        Dim file = TempFile()
        RunMain(Sub(f)
            Drag(f, 20, 20, 120, 20)
            f.mnuGrRect.PerformClick()
            Drag(f, 20, 40, 120, 80)
            ' Cancel in the save dialog must write nothing and leave the starting title.
            Answer(Sub(dlg) ChooseFile(dlg, file, "Cancel"))
            f.mnuFileSave.PerformClick()
            Assert.False(IO.File.Exists(file))
            Assert.Equal("LinesVB", f.Text)

            Answer(Sub(dlg) ChooseFile(dlg, file, "Save"))
            f.mnuFileSave.PerformClick()
            Assert.Equal("GraphVB - " & file, f.Text)
        End Sub)
        ' Read only after RunMain returns, once the form's thread has ended; the shapes come back
        ' as an ArrayList in drawing order, line first, then rectangle.
        Using s = IO.File.OpenRead(file)
            Dim shapes = CType(New Runtime.Serialization.Formatters.Soap.SoapFormatter().Deserialize(s), ArrayList)
            Assert.Equal(2, shapes.Count)
            Assert.IsType(Of GraphVB.LineCls)(shapes(0))
            Assert.IsType(Of GraphVB.RectCls)(shapes(1))
        End Using
        IO.File.Delete(file)
    End Sub

    <Fact>
    Public Sub Open_ReplacesTheDrawingWithTheSavedShapesInTheirColours()
        Dim file = TempFile()
        Dim foreign = TempFile()
        RunMain(Sub(f)
            f.mnuColorRed.PerformClick()
            Drag(f, 20, 20, 120, 20)
            Answer(Sub(dlg) ChooseFile(dlg, file, "Save"))
            f.mnuFileSave.PerformClick()
            f.mnuFileNew.PerformClick()
            f.mnuColorGreen.PerformClick()
            Drag(f, 20, 60, 120, 60)
            ' The save retitled the window, so the title is put back to show whether the cancelled
            ' open below changes it.
            f.Text = "LinesVB"

            Answer(Sub(dlg) ChooseFile(dlg, file, "Cancel"))
            f.mnuFileOpen.PerformClick()
            Assert.True(Has(Canvas(f), 70, 60, Color.Green))
            Assert.Equal("LinesVB", f.Text)

            ' Another program reading the file does not keep it from opening.
            Using IO.File.OpenRead(file)
                ' OpenRead shares the file for reading only, so this open succeeds only if the
                ' program asks for read access alone.
                Answer(Sub(dlg) ChooseFile(dlg, file, "Open"))
                f.mnuFileOpen.PerformClick()
            End Using
            Dim bmp = Canvas(f)
            ' The red line from the file is back and the green one drawn after New is gone, so
            ' opening replaces the drawing rather than adding to it.
            Assert.True(Has(bmp, 70, 20, Color.Red))
            Assert.False(Has(bmp, 70, 60, Color.Green))
            Assert.Equal("GraphVB - " & file, f.Text)

            ' A file that holds other objects than shapes is refused and the drawing stays.
            Using s = IO.File.Create(foreign)
                Call New Runtime.Serialization.Formatters.Soap.SoapFormatter().Serialize(s, New ArrayList From {New Uri("http://localhost/")})
            End Using
            Answer(Sub(dlg) ChooseFile(dlg, foreign, "Open"))
            ' The list holds a Uri instead of shapes. PerformClick runs the handler on this
            ' thread, so the SerializationException reaches Assert.Throws, and the red line must
            ' still be there afterwards.
            Assert.Throws(Of Runtime.Serialization.SerializationException)(Sub() f.mnuFileOpen.PerformClick())
            Assert.True(Has(Canvas(f), 70, 20, Color.Red))
        End Sub)
        IO.File.Delete(file)
        IO.File.Delete(foreign)
    End Sub

    <Fact>
    Public Sub Exit_ClosesTheWindowAndEndsTheProgram()
        RunMain(Sub(f)
            f.mnuFileExit.PerformClick()
            ' Exit must dispose the form during the click, so Drive then skips its own Close.
            Assert.True(f.IsDisposed)
        End Sub)
    End Sub

End Class
