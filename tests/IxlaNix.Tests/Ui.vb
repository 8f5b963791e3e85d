Imports System.Collections.Concurrent
Imports System.IO
Imports System.Reflection
Imports System.Runtime.ExceptionServices
Imports System.Threading
Imports Timer = System.Windows.Forms.Timer
Imports WW.Math
Imports Xunit

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' All WinForms work runs on one STA thread shared by the tests, one test at a time; a Timer acts on
''' modal windows from inside their loops.
''' </summary>
Friend Module Ui
    Private ReadOnly Jobs As New BlockingCollection(Of Action)()
    Private ReadOnly Worker As Thread = StartWorker()
    Private Failure As Exception
    Private ReadOnly Pending As New List(Of Timer)

    Private Function StartWorker() As Thread
        Dim t As New Thread(Sub()
                                For Each job In Jobs.GetConsumingEnumerable() : job() : Next
                            End Sub) With {.IsBackground = True}
        t.SetApartmentState(ApartmentState.STA)
        t.Start()
        Return t
    End Function

    Private Sub CloseAll()
        For Each f In Application.OpenForms.Cast(Of Form)().Reverse().ToList() : f.Close() : Next
    End Sub

    ''' <summary>Runs body on the UI thread, closes what it left open, rethrows the first failure.
    ''' A watchdog closes every window after 30 s so a broken modal loop fails instead of hanging.</summary>
    Sub Run(body As Action)
        Dim err As Exception = Nothing
        Using done As New ManualResetEventSlim()
            Jobs.Add(Sub()
                         Failure = Nothing
                         Dim dog As New Timer With {.Interval = 30000}
                         AddHandler dog.Tick, Sub()
                                                  dog.Stop()
                                                  Failure = If(Failure, New TimeoutException("a window stayed open"))
                                                  CloseAll()
                                              End Sub
                         dog.Start()
                         Try
                             body()
                         Catch ex As Exception
                             err = ex
                         Finally
                             dog.Dispose()
                             For Each t In Pending : t.Dispose() : Next
                             Pending.Clear()
                             err = If(Failure, err)
                             CloseAll()
                             done.Set()
                         End Try
                     End Sub)
            If Not done.Wait(TimeSpan.FromMinutes(2)) Then Throw New TimeoutException("UI thread hung")
        End Using
        If err IsNot Nothing Then ExceptionDispatchInfo.Capture(err).Throw()
    End Sub

    ''' <summary>From a Timer (so also inside a modal loop), acts once on the first visible form that pick accepts.</summary>
    Sub WhenShown(pick As Func(Of Form, Boolean), act As Action(Of Form))
        Dim tm As New Timer With {.Interval = 50}
        Pending.Add(tm)
        AddHandler tm.Tick, Sub()
                                Dim f = Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(x) x.Visible AndAlso pick(x))
                                If f Is Nothing Then Return
                                tm.Dispose()
                                Try
                                    act(f)
                                Catch ex As Exception
                                    Failure = If(Failure, ex)
                                    CloseAll()
                                End Try
                            End Sub
        tm.Start()
    End Sub

    Sub Pump(Optional ms As Integer = 150)
        Dim t = Environment.TickCount
        Do
            Application.DoEvents() : Thread.Sleep(5)
        Loop While Environment.TickCount - t < ms
    End Sub

    Function Viewer(file As String) As dlgCADViewer
        Dim v As New dlgCADViewer() With {.CADFile = file}
        v.Show() : Pump()
        Return v
    End Function

    Sub ResetSettings()
        Try : DeleteSetting("IxlaNix") : Catch : End Try
    End Sub

    Sub Raise(target As Object, method As String, e As EventArgs)
        Try
            target.GetType().GetMethod(method, BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(target, {e})
        Catch ex As TargetInvocationException
            ExceptionDispatchInfo.Capture(ex.InnerException).Throw()
        End Try
    End Sub

    Sub Mouse(c As Control, method As String, b As MouseButtons, x As Integer, y As Integer, Optional delta As Integer = 0)
        Raise(c, method, New MouseEventArgs(b, 1, x, y, delta))
    End Sub

    Function Px(c As GARSAVIKCtrlCADViewer, x As Double, y As Double) As Point
        Return c.ConvertModelPoint2Video(New Point2D(x, y))
    End Function

    ''' <summary>The control painted as WM_PAINT would: background, then OnPaint.</summary>
    Function Snap(c As Control) As Bitmap
        Dim b As New Bitmap(c.ClientSize.Width, c.ClientSize.Height)
        Using g = Graphics.FromImage(b)
            g.Clear(c.BackColor)
            Raise(c, "OnPaint", New PaintEventArgs(g, c.ClientRectangle))
        End Using
        Return b
    End Function

    ''' <summary>Pixels (in r, or in the 7x7 square about p) that are at least 40% ink of colour ink over bg, anti-aliasing included.</summary>
    Function Count(b As Bitmap, ink As Color, bg As Color, Optional r As Rectangle? = Nothing) As Integer
        Dim a = If(r, New Rectangle(Point.Empty, b.Size))
        a.Intersect(New Rectangle(Point.Empty, b.Size))
        Dim d = {CInt(ink.R) - bg.R, CInt(ink.G) - bg.G, CInt(ink.B) - bg.B}
        Dim dd = d(0) * d(0) + d(1) * d(1) + d(2) * d(2), n = 0
        For y = a.Top To a.Bottom - 1
            For x = a.Left To a.Right - 1
                Dim p = b.GetPixel(x, y), q = {CInt(p.R) - bg.R, CInt(p.G) - bg.G, CInt(p.B) - bg.B}
                Dim t = (q(0) * d(0) + q(1) * d(1) + q(2) * d(2)) / dd
                Dim res = Math.Sqrt((q(0) - t * d(0)) ^ 2 + (q(1) - t * d(1)) ^ 2 + (q(2) - t * d(2)) ^ 2)
                If t >= 0.4 AndAlso res < 40 Then n += 1
            Next
        Next
        Return n
    End Function

    Function Find(Of T As Control)(root As Control, pick As Func(Of T, Boolean)) As T
        For Each k As Control In root.Controls
            Dim hit = If(TypeOf k Is T AndAlso pick(DirectCast(k, T)), DirectCast(k, T), Find(k, pick))
            If hit IsNot Nothing Then Return hit
        Next
        Return Nothing
    End Function

    ''' <summary>The text of a message box (Mono keeps it in a private field).</summary>
    Function MessageText(f As Form) As String
        Return String.Join("|", f.GetType().GetFields(BindingFlags.Instance Or BindingFlags.NonPublic).
            Where(Function(x) x.FieldType Is GetType(String)).Select(Function(x) x.GetValue(f)))
    End Function

    Function IsMessageBox(f As Form) As Boolean
        Return f.GetType().Name = "MessageBoxForm"
    End Function

    ''' <summary>Runs act and returns the text of the message box it shows, closing the box.</summary>
    Function MessageOf(act As Action) As String
        Dim text As String = Nothing
        WhenShown(AddressOf IsMessageBox, Sub(f)
                                              text = MessageText(f)
                                              f.Close()
                                          End Sub)
        act()
        Return text
    End Function

    ''' <summary>A left click in the middle of a grid cell, as the mouse gives it.</summary>
    Sub ClickCell(g As DataGridView, col As Integer, row As Integer)
        Dim r = g.GetCellDisplayRectangle(col, row, False), x = r.X + r.Width \ 2, y = r.Y + r.Height \ 2
        For Each m In {"OnMouseDown", "OnMouseUp", "OnMouseClick"} : Mouse(g, m, MouseButtons.Left, x, y) : Next
        Pump()
    End Sub

    Function Around(p As Point) As Rectangle
        Return New Rectangle(p.X - 3, p.Y - 3, 7, 7)
    End Function

    ''' <summary>Writes a DXF from "code value" tokens separated by blanks.</summary>
    Private Function Dxf(name As String, groups As String) As String
        Dim p = Path.Combine(Path.GetTempPath(), "ixlanix tests", name)
        Directory.CreateDirectory(Path.GetDirectoryName(p))
        File.WriteAllText(p, String.Join(vbLf, groups.Split({" "c, vbLf, vbCr}, StringSplitOptions.RemoveEmptyEntries)) & vbLf)
        Return p
    End Function

    ''' <summary>Layers 0, RED (ACI 1), GREEN (ACI 3), OFF (ACI 5, switched off). Model extents (0,0)-(200,100):
    ''' a layer-0 LINE, a GREEN ARC, a TEXT, an INSERT on RED of block B; a paper-space LINE (0,0)-(400,300).</summary>
    Public ReadOnly Plan As String = Dxf("plan.dxf", "
0 SECTION 2 TABLES 0 TABLE 2 LAYER 0 LAYER 2 0 62 7 0 LAYER 2 RED 62 1 0 LAYER 2 GREEN 62 3
0 LAYER 2 OFF 62 -5 0 ENDTAB 0 ENDSEC
0 SECTION 2 BLOCKS 0 BLOCK 2 B 70 0 10 0 20 0 0 LINE 8 0 10 0 20 0 11 40 21 0 0 ENDBLK 0 ENDSEC
0 SECTION 2 ENTITIES 0 LINE 8 0 10 0 20 0 11 200 21 100 0 ARC 8 GREEN 10 150 20 50 40 20 50 0 51 180
0 TEXT 8 0 10 10 20 80 40 10 1 IX 0 INSERT 8 RED 2 B 10 100 20 20
0 LINE 8 0 67 1 10 0 20 0 11 400 21 300 0 ENDSEC 0 EOF")

    ''' <summary>One layer-0 LINE (0,0)-(50,40), no paper space.</summary>
    Public ReadOnly Detail As String = Dxf("detail.dxf", "0 SECTION 2 ENTITIES 0 LINE 8 0 10 0 20 0 11 50 21 40 0 ENDSEC 0 EOF")

    ''' <summary>The w x h model box from (0,0) sits centred in the client and spans it, less the 5 px margins, on one axis.</summary>
    Sub AssertFitted(c As GARSAVIKCtrlCADViewer, w As Double, h As Double)
        Dim a = Px(c, 0, 0), b = Px(c, w, h), s = c.ClientSize
        Assert.InRange(a.X + b.X - s.Width, -2, 2)
        Assert.InRange(a.Y + b.Y - s.Height, -2, 2)
        Dim gapX = s.Width - 10 - (b.X - a.X), gapY = s.Height - 10 - (a.Y - b.Y)
        Assert.True(gapX >= -1 AndAlso gapY >= -1 AndAlso Math.Min(gapX, gapY) <= 1, $"box {a}-{b} in {s}")
    End Sub
End Module
