Imports System.Runtime.Serialization.Formatters.Soap
Imports System.IO

'-------------------------------------------------------------------------------------------
'形状を描画するためのクラス
'-------------------------------------------------------------------------------------------
Public Class frmMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The constructor only builds the designer controls; the shape list and the menu and color
    ''' state are first set in the Load handler, so GraphObjs is still Nothing until Load has run.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        'この呼び出しは、Windows フォーム デザイナで必要です.
        InitializeComponent()

    End Sub

    '-----------------------------------------------------------------------------------------
    '共有グローバル変数
    '-----------------------------------------------------------------------------------------
    Dim CurFileName As String
    ''' <summary>
    ''' Holds the GraphicsCls shapes in the order they were drawn, and Paint draws them in that
    ''' order, so later shapes cover earlier ones; New clears it, Open replaces it and Save writes
    ''' it out.
    ''' </summary>
    Dim GraphObjs As ArrayList
    ''' <summary>
    ''' Anchor of the current drag, set on MouseDown and used as the first point of every shape
    ''' built on MouseUp.
    ''' </summary>
    Dim StartPoint As Point
    ''' <summary>
    ''' Last mouse position drawn as the preview outline, kept so MouseMove can paint over the old
    ''' outline before drawing the new one.
    ''' </summary>
    Dim RubberPoint As Point
    ''' <summary>
    ''' True only between MouseDown and MouseUp; MouseMove draws nothing while it is False.
    ''' </summary>
    Dim MouseStatus As Boolean
    ''' <summary>
    ''' Drawing color, always computed by changePen from the color menu checkmarks.
    ''' </summary>
    Dim curCol As Color
    ''' <summary>
    ''' Chooses which shape class MouseUp builds and whether the preview is a line or a rectangle.
    ''' </summary>
    Dim curShape As GraphicsCls.GrapicsObjType
    ''' <summary>
    ''' Shared by the Open and Save dialogs; the first description/pattern pair is the default
    ''' filter.
    ''' </summary>
    Dim FileFilter As String = "xvbファイル(*.xvb)|*.xvb|すべて(*.*)|*.*"
    '-----------------------------------------------------------------------------------------
    ' メインプログラムの開始点
    '-----------------------------------------------------------------------------------------
    <STAThread()> _
    Public Shared Sub Main()
        ' Application.Run shows the form and blocks until it closes.
        System.Windows.Forms.Application.Run(New frmMain())
    End Sub 'Main
    '-----------------------------------------------------------------------------------------
    'フォームのロード開始時に発生 
    '-----------------------------------------------------------------------------------------
    Private Sub frmMain_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The list must exist before InitDraw clears it and before the first Paint enumerates it.
        GraphObjs = New ArrayList
        panel1.Dock = DockStyle.Fill
        InitDraw()
    End Sub
    '------------------------------------------------------------------------------------------
    '[新規作成]メニュークリック時に発生
    '------------------------------------------------------------------------------------------
    Private Sub mnuFileNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFileNew.Click
        InitDraw()
    End Sub
    ''' <summary>
    ''' Resets to an empty canvas with blue and the line tool; the color checkmarks are set before
    ''' changePen because changePen reads them, so Blue checked alone yields Color.Blue.
    ''' </summary>
    Private Sub InitDraw()
        GraphObjs.Clear()

        'メニューと共有変数の初期化
        mnuColorRed.Checked = False
        mnuColorGreen.Checked = False
        mnuColorBlue.Checked = True
        MouseStatus = False
        changePen()
        ' Repaints with the now empty list, which wipes the old shapes from the panel.
        panel1.Refresh()
        curShape = GraphicsCls.GrapicsObjType.LineType
        resetmnuGr()
        mnuGrLine.Checked = True
    End Sub
    '-----------------------------------------------------------------------------------------
    '[開く]メニュークリック時に発生
    '-----------------------------------------------------------------------------------------
    Private Sub mnuFileOpen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFileOpen.Click
        ' Loads a list of shapes written by Save and makes it the current drawing.
        Dim TargetStream As FileStream
        Dim Formatter As SoapFormatter
        Dim RestoredMessage As Object

        openFileDlg.Filter = FileFilter

        If openFileDlg.ShowDialog(Me) = DialogResult.OK Then
            CurFileName = openFileDlg.FileName '選択されたファイルを取得
            ' The file is opened before the Try, so if opening throws there is no stream to close.
            TargetStream = File.OpenRead(CurFileName)
            Try
                Formatter = New SoapFormatter()
                ' The formatter asks this binder to resolve each type named in the stream while it
                ' rebuilds the objects.
                Formatter.Binder = New GraphicsBinder()
                RestoredMessage = Formatter.Deserialize(TargetStream)

                ' The root object must be an ArrayList; any other type makes the cast throw, and
                ' GraphObjs keeps the previous drawing.
                GraphObjs = CType(RestoredMessage, ArrayList)
            Finally
                ' Finally closes the file whether or not deserialization throws.
                TargetStream.Close() : TargetStream = Nothing
            End Try

            ' The title and repaint are reached only when the load completed without an exception.
            Me.Text = "GraphVB - " & CurFileName
            panel1.Refresh()
        End If

    End Sub
    '-----------------------------------------------------------------------------------------
    '[保存]メニュークリック時に発生
    '-----------------------------------------------------------------------------------------
    Private Sub mnuFileSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFileSave.Click
        ' Writes the whole shape list to a file, always asking for a name even when CurFileName is
        ' already set.
        Dim TargetStream As FileStream
        Dim Formatter As SoapFormatter

        saveFileDlg.Filter = FileFilter

        If saveFileDlg.ShowDialog(Me) = DialogResult.OK Then
            CurFileName = saveFileDlg.FileName
            ' File.Create truncates an existing file of that name.
            TargetStream = File.Create(CurFileName)
            Formatter = New SoapFormatter()
            ' Every element in the list must be of a serializable class, or Serialize throws.
            Formatter.Serialize(TargetStream, Me.GraphObjs)
            TargetStream.Close() : TargetStream = Nothing
            Me.Text = "GraphVB - " & CurFileName
        End If

    End Sub
    '-----------------------------------------------------------------------------------------
    '[終了]メニュークリック時に発生
    '-----------------------------------------------------------------------------------------
    Private Sub mnuFileExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFileExit.Click
        ' Closing the form passed to Application.Run ends the application.
        Me.Close()
    End Sub
    '-----------------------------------------------------------------------------------------
    '[panel1]マウスクリック時に発生 （開始座標をセット）
    '-----------------------------------------------------------------------------------------
    Private Sub panel1_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles panel1.MouseDown
        ' Both points start at the press position, so the first MouseMove erases only a
        ' zero-length outline.
        Me.StartPoint = New Point(e.X, e.Y)
        Me.RubberPoint = New Point(e.X, e.Y)
        MouseStatus = True
    End Sub
    '-----------------------------------------------------------------------------------------
    '[panel1]マウスリリース時に発生（オブジェクトをArrayListに追加してPaintを実施）
    '-----------------------------------------------------------------------------------------
    Private Sub panel1_MouseUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles panel1.MouseUp
        ' Ends a drag by turning the start and release points into one shape in the current color,
        ' appending it, and repainting.
        Dim l As LineCls
        Dim r As RectCls
        Dim el As EllipseCls
        Dim t As TextCls
        Dim frmTB As frmTextBox
        Dim strText As String
        ' The flag is cleared first so no preview is drawn after release, including while the text
        ' dialog below is open.
        MouseStatus = False

        'Penを修正
        changePen()

        '線を追加
        If curShape = GraphicsCls.GrapicsObjType.LineType Then
            l = New LineCls(curCol, StartPoint, New Point(e.X, e.Y))
            GraphObjs.Add(l)
        End If
        '長方形を追加
        If curShape = GraphicsCls.GrapicsObjType.RectType Then
            r = New RectCls(curCol, StartPoint, New Point(e.X, e.Y))
            GraphObjs.Add(r)
        End If
        '楕円を追加
        If curShape = GraphicsCls.GrapicsObjType.EllipseType Then
            el = New EllipseCls(curCol, StartPoint, New Point(e.X, e.Y))
            GraphObjs.Add(el)
        End If
        '文字列を追加
        If curShape = GraphicsCls.GrapicsObjType.TextType Then
            ' A modal dialog asks for the string; if it is not closed with OK, nothing is added.
            frmTB = New frmTextBox
            If frmTB.ShowDialog(Me) = DialogResult.OK Then
                strText = frmTB.TextBox1.Text
                t = New TextCls(curCol, StartPoint, New Point(e.X, e.Y), strText)
                GraphObjs.Add(t)
            End If
            ' The dialog is disposed only after its TextBox1 text has been read.
            frmTB.Dispose()
            frmTB = Nothing
        End If

        ' Refresh repaints the whole list, which also covers the preview outlines drawn during the
        ' drag.
        panel1.Refresh()
    End Sub
    '-----------------------------------------------------------------------------------------
    '[panel1]PaintハンドリングによるObject描画
    '-----------------------------------------------------------------------------------------
    Private Sub panel1_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles panel1.Paint
        Dim g As Graphics
        Dim SomeObject As GraphicsCls
        Dim ES As IEnumerator

        g = e.Graphics
        '登録数だけObjectを取得する
        ES = GraphObjs.GetEnumerator()

        ' Each element is cast to GraphicsCls and draws itself, so this loop needs no knowledge of
        ' the concrete shape classes.
        While ES.MoveNext() = True
            'SomeObjectに各物体を設定
            SomeObject = CType(ES.Current, GraphicsCls)
            SomeObject.Draw(g)
        End While

    End Sub
    '-----------------------------------------------------------------------------------------
    '[panel1]マウスムーブ時に発生 
    '-----------------------------------------------------------------------------------------
    Private Sub panel1_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles panel1.MouseMove
        Dim dc As Graphics
        Dim TempPen As Pen
        Dim TempRect As Rectangle

        If MouseStatus = False Then Exit Sub

        ' This draws straight onto the panel outside Paint; nothing drawn here is stored, and the
        ' next repaint replaces it.
        dc = Me.panel1.CreateGraphics

        '一度前の図形を消す
        TempPen = New Pen(Me.panel1.BackColor, 1)
        '前の図形の描画
        If curShape = GraphicsCls.GrapicsObjType.LineType Then
            dc.DrawLine(TempPen, StartPoint, RubberPoint)
        Else
            ' Every tool other than the line, including ellipse and text, previews as the
            ' rectangle getRect builds from the two points.
            TempRect = GraphicsCls.getRect(StartPoint, RubberPoint)
            dc.DrawRectangle(TempPen, TempRect)
        End If

        '新しい図形を描く
        RubberPoint = New Point(e.X, e.Y)
        TempPen.Dispose()
        ' The new outline is drawn one pixel wide in white.
        TempPen = New Pen(Color.White, 1)
        '新しい図形の描画
        If curShape = GraphicsCls.GrapicsObjType.LineType Then
            dc.DrawLine(TempPen, StartPoint, RubberPoint)
        Else
            TempRect = GraphicsCls.getRect(StartPoint, RubberPoint)
            dc.DrawRectangle(TempPen, TempRect)
        End If
        TempPen.Dispose()
        ' Graphics from CreateGraphics belongs to this handler and is disposed here.
        dc.Dispose()
    End Sub

    ''' <summary>
    ''' One handler serves all three color items; all three are unchecked and then the clicked
    ''' sender is checked, so exactly one stays checked.
    ''' </summary>
    Private Sub mnuColor_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuColorBlue.Click, mnuColorGreen.Click, mnuColorRed.Click
        mnuColorBlue.Checked = False
        mnuColorRed.Checked = False
        mnuColorGreen.Checked = False
        CType(sender, MenuItem).Checked = True
        changePen()
    End Sub
    ''' <summary>
    ''' Blue is the fallback; Green is tested after Red, so if both were checked Green would win.
    ''' </summary>
    Private Sub changePen()
        curCol = Color.Blue
        If mnuColorRed.Checked Then curCol = Color.Red
        If mnuColorGreen.Checked Then curCol = Color.Green
        ' The status bar shows Color.ToString, for example "Color [Red]".
        statusBar1.Text = curCol.ToString()
    End Sub
    ''' <summary>
    ''' Each tool handler sets curShape and then moves the single checkmark; curShape, not the
    ''' checkmark, decides what MouseUp builds.
    ''' </summary>
    Private Sub mnuGrLine_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuGrLine.Click
        curShape = GraphicsCls.GrapicsObjType.LineType
        resetmnuGr()
        mnuGrLine.Checked = True
    End Sub
    Private Sub mnuGrRect_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuGrRect.Click
        curShape = GraphicsCls.GrapicsObjType.RectType
        resetmnuGr()
        mnuGrRect.Checked = True
    End Sub
    Private Sub mnuGrEllipse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuGrEllipse.Click
        curShape = GraphicsCls.GrapicsObjType.EllipseType
        resetmnuGr()
        mnuGrEllipse.Checked = True
    End Sub
    Private Sub mnuGrText_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuGrText.Click
        curShape = GraphicsCls.GrapicsObjType.TextType
        resetmnuGr()
        mnuGrText.Checked = True
    End Sub
    ''' <summary>
    ''' Clears all four tool checkmarks so the caller can check exactly one.
    ''' </summary>
    Private Sub resetmnuGr()
        mnuGrLine.Checked = False
        mnuGrRect.Checked = False
        mnuGrEllipse.Checked = False
        mnuGrText.Checked = False
    End Sub


End Class
