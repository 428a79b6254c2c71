''' <summary>
''' One test a job of Form1, run on the virtual port of stubs/: the tests write the device's bytes to
''' its other end (DEVICE_END) and raise SerialPort1's DataReceived the way stubs/EventSource does.
''' </summary>
Public Class Form1Tests
    Implements IDisposable

    Private Const VirtualPort = "/dev/ttyUSB0"
    Private ReadOnly form As New Form1()

    Public Sub New()
        form.Show()
        Application.DoEvents()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        If form.SerialPort1.IsOpen Then form.SerialPort1.Close()
        form.Dispose()
    End Sub

    <Fact>
    Public Sub StartListsThePortsSortedWithTheFirstSelected()
        Dim names = SerialPort.GetPortNames()
        Array.Sort(names)

        Assert.True(form.Visible)
        Assert.Equal(names, form.ComboBox1.Items.Cast(Of String)())
        ' tests/run runs this test once more where /dev holds no serial port: the list stays empty.
        If names.Length = 0 Then Return
        Assert.Equal(0, form.ComboBox1.SelectedIndex)
        Assert.Equal(names(0), form.SerialPort1.PortName)
    End Sub

    <Fact>
    Public Sub ChoosingAPortSetsThePortName()
        form.ComboBox1.SelectedItem = VirtualPort

        Assert.Equal(VirtualPort, form.SerialPort1.PortName)
    End Sub

    <Fact>
    Public Sub OpenThenCloseWaitsForTheWaitingBytes()
        ' A port that is gone stays closed: the form tells why and the button still reads OPEN.
        form.SerialPort1.PortName = Environment.GetEnvironmentVariable("DEVICE_END") & ".gone"
        Using closeMessage As New Windows.Forms.Timer() With {.Interval = 300, .Enabled = True}
            AddHandler closeMessage.Tick, Sub() Application.OpenForms(Application.OpenForms.Count - 1).Close()
            form.Button6.PerformClick()
        End Using
        Assert.False(form.SerialPort1.IsOpen)
        Assert.Equal("OPEN", form.Button6.Text)
        Assert.True(form.ComboBox1.Enabled)

        Open()
        Assert.True(form.SerialPort1.IsOpen)
        Assert.Equal("CLOSE", form.Button6.Text)
        Assert.Equal(SystemColors.Control, form.Button6.BackColor)
        Assert.False(form.ComboBox1.Enabled)
        Assert.True(form.Timer1.Enabled)

        Send(Frame(1, 2, 3, 4, 5, 6, 7, 8))
        Dim late As New Thread(Sub()
                                   Thread.Sleep(300)
                                   RaiseDataReceived()
                               End Sub)
        late.Start()
        form.Button6.PerformClick()
        late.Join()

        Assert.Equal(1, Field("data_start_pointer"))
        Assert.False(form.SerialPort1.IsOpen)
        Assert.Equal("OPEN", form.Button6.Text)
        Assert.Equal(Color.Red, form.Button6.BackColor)
        Assert.True(form.ComboBox1.Enabled)
        Assert.False(form.Timer1.Enabled)
    End Sub

    <Fact>
    Public Sub ReceiveFillsOneRowAFrame()
        Open()
        Dim first = Frame(1, 2, 300, 1024, 5, 6, 7, 8)
        Dim second = Frame(9, 10, 11, 12, 13, 14, 15, 16)

        Receive(first.Concat(second).ToArray())

        Assert.Equal(first, Row(0).Take(18))
        Assert.Equal(second, Row(1).Take(18))
        Assert.Equal(2, Field("data_start_pointer"))
    End Sub

    <Fact>
    Public Sub ReceiveFrameRules()
        Open()

        ' A lone 255 among the data bytes does not end the frame.
        Dim lone = Frame(255, 2, 3, 4, 5, 6, 7, 8)
        Receive(lone)
        Assert.Equal(lone, Row(0).Take(18))
        Assert.Equal(1, Field("data_start_pointer"))

        ' A frame of more than 20 bytes keeps overwriting column 19.
        Receive(Enumerable.Range(1, 22).Concat({255, 255}).ToArray())
        Assert.Equal(Enumerable.Range(1, 19).Concat({255, 0}), Row(1))
        Assert.Equal(0, Row(2)(0))
        Assert.Equal(2, Field("data_start_pointer"))

        ' The ring wraps from row 1000 back to 0.
        GetType(Form1).GetField("data_start_pointer", BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(form, 1000)
        Dim last = Frame(8, 7, 6, 5, 4, 3, 2, 1)
        Receive(last)
        Assert.Equal(last, Row(1000).Take(18))
        Assert.Equal(0, Field("data_start_pointer"))
    End Sub

    <Fact>
    Public Sub PlotDrawsOnlyTheTickedChannelsAtTheirValues()
        Open()
        Receive(Enumerable.Repeat(Frame(300, 0, 0, 0, 0, 0, 0, 0), 60).SelectMany(Function(f) f).ToArray())
        ' The newest rows are drawn at the right, 0 at the bottom and 1024 at the top.
        Dim x = 990 * (form.PictureBox1.Width - 80) \ 1000 + 40
        Dim y = (1024 - 300) * (form.PictureBox1.Height - 80) \ 1024 + 40
        Dim upsideDown = 300 * (form.PictureBox1.Height - 80) \ 1024 + 40

        form.CheckBox1.Checked = True
        LetTimer1Redraw()
        Assert.True(ColourNear(x, y, Color.Yellow))
        Assert.False(ColourNear(x, upsideDown, Color.Yellow))

        form.CheckBox1.Checked = False
        LetTimer1Redraw()
        Assert.False(ColourNear(x, y, Color.Yellow))

        ' Each segment runs from the previous sample to this one, so one sample of 1024 among
        ' zeros peaks at its own x on the top line. A window this wide spreads the samples apart.
        form.Bounds = New Rectangle(0, 0, 8000, 700)
        Receive(Frame(1024, 0, 0, 0, 0, 0, 0, 0).Concat(Enumerable.Repeat(Frame(0, 0, 0, 0, 0, 0, 0, 0), 10).SelectMany(Function(f) f)).ToArray())
        form.CheckBox1.Checked = True
        LetTimer1Redraw()
        ' The write row is drawn at 1000, so the peak, 11 rows before it, is drawn at 989.
        Dim peak = 989 * (form.PictureBox1.Width - 80) \ 1000 + 40
        Assert.True(ColourNear(peak, 43, Color.Yellow))
    End Sub

    <Fact>
    Public Sub ResizeRedrawsTheChartToTheNewSize()
        form.Timer1.Stop()
        form.Size = New Size(form.Width + 200, form.Height + 100)

        ' The grid's middle lines cross at the centre of the new picture box.
        Dim x = form.PictureBox1.Width \ 2
        Dim y = form.PictureBox1.Height \ 2
        Assert.True(ColourNear(x, y + 10, Color.LightGray))
        Assert.True(ColourNear(x + 10, y, Color.LightGray))

        ' Each redraw releases its buffer, graphics, font and pens: a hundred redraws add little memory.
        Dim before = Process.GetCurrentProcess().WorkingSet64
        For i = 1 To 100
            form.Width += If(i Mod 2 = 0, 1, -1)
        Next
        Assert.True(Process.GetCurrentProcess().WorkingSet64 - before < 20 * 1024 * 1024)
    End Sub

    Private Sub Open()
        form.ComboBox1.SelectedItem = VirtualPort
        ' Never the machine's own line.
        Assert.Equal(VirtualPort, form.SerialPort1.PortName)
        form.Button6.PerformClick()
    End Sub

    Private Shared Function Frame(ByVal ParamArray values As Integer()) As Integer()
        Return values.SelectMany(Function(v) {v Mod 256, v \ 256}).Concat({255, 255}).ToArray()
    End Function

    ''' <summary>Writes the bytes to the device end and waits until they all wait at the port.</summary>
    Private Sub Send(ByVal bytes As Integer())
        Using device As New FileStream(Environment.GetEnvironmentVariable("DEVICE_END"), FileMode.Open, FileAccess.Write)
            device.Write(bytes.Select(Function(b) CByte(b)).ToArray(), 0, bytes.Length)
        End Using
        Dim waited = Stopwatch.StartNew()
        Do Until form.SerialPort1.BytesToRead >= bytes.Length OrElse waited.ElapsedMilliseconds > 5000
            Thread.Sleep(10)
        Loop
    End Sub

    Private Sub Receive(ByVal bytes As Integer())
        Send(bytes)
        RaiseDataReceived()
    End Sub

    ''' <summary>Mono never raises DataReceived itself; its internal OnDataReceived does.</summary>
    Private Sub RaiseDataReceived()
        Dim raise = GetType(SerialPort).GetMethod("OnDataReceived", BindingFlags.NonPublic Or BindingFlags.Instance, Nothing, {GetType(SerialDataReceivedEventArgs)}, Nothing)
        raise.Invoke(form.SerialPort1, {Activator.CreateInstance(GetType(SerialDataReceivedEventArgs), BindingFlags.NonPublic Or BindingFlags.Instance, Nothing, {SerialData.Chars}, Nothing)})
    End Sub

    Private Function Field(ByVal name As String) As Object
        Return GetType(Form1).GetField(name, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(form)
    End Function

    Private Function Row(ByVal index As Integer) As Integer()
        Dim data = CType(Field("RX_Data"), Integer(,))
        Return Enumerable.Range(0, 21).Select(Function(column) data(index, column)).ToArray()
    End Function

    ''' <summary>Runs the form's messages long enough for Timer1 to redraw.</summary>
    Private Shared Sub LetTimer1Redraw()
        Dim waited = Stopwatch.StartNew()
        Do While waited.ElapsedMilliseconds < 400
            Application.DoEvents()
            Thread.Sleep(10)
        Loop
    End Sub

    ''' <summary>Reads PictureBox1 back from the screen: does the colour stand within 3 pixels of (x, y)?</summary>
    Private Function ColourNear(ByVal x As Integer, ByVal y As Integer, ByVal colour As Color) As Boolean
        Using shot As New Bitmap(form.PictureBox1.Width, form.PictureBox1.Height)
            Using g = Graphics.FromImage(shot)
                g.CopyFromScreen(form.PictureBox1.PointToScreen(Point.Empty), Point.Empty, shot.Size)
            End Using
            For dx = -3 To 3
                For dy = -3 To 3
                    If shot.GetPixel(x + dx, y + dy).ToArgb() = colour.ToArgb() Then Return True
                Next
            Next
        End Using
        Return False
    End Function

End Class
