''' <summary>
''' Receives frames of bytes from a serial port into a ring of rows, and redraws them as up to eight
''' line traces on a grid in PictureBox1. The port's receive handler runs on its own thread. It
''' stores each byte in the current row and advances data_start_pointer whenever two 255 bytes
''' arrive in a row. Write_Spectrum runs at load, on each timer tick and on resize, and reads the
''' ring under the same lock from the oldest row to the newest. Each channel is a two-byte value,
''' low byte first, drawn against a 0 to 1024 scale. Button6 opens and closes the port and switches
''' the timer, and the combo box chooses the port name while the port is closed.
''' </summary>
Public Class Form1

#Region "variables"
    ''' <summary>
    ''' Number of horizontal grid divisions; 8 gives nine horizontal lines and nine value labels.
    ''' </summary>
    Public Const div_y = 8
    ''' <summary>
    ''' Number of vertical grid divisions; 10 gives eleven vertical lines labelled 0 to 10.
    ''' </summary>
    Public Const div_x = 10
    ''' <summary>
    ''' Pixel margins between the picture box edge and the grid, above and below here, left and
    ''' right on the next line; the labels and clock are drawn inside them.
    ''' </summary>
    Public Const box_delta_y As Integer = 40
    Public Const box_delta_x As Integer = 40

    ''' <summary>
    ''' Highest ring row index; rows 0 to 1000 form the ring, so a redraw plots 1001 frames across
    ''' the grid width.
    ''' </summary>
    Public Const MAX_DATA As Integer = 1000
    ''' <summary>
    ''' Value drawn on the top grid line; a channel value of 0 lands on the bottom line.
    ''' </summary>
    Public Const MAX_DATA_VALUE = 1024

    ''' <summary>
    ''' One row per received frame, one column per byte in arrival order; the twentieth and later
    ''' bytes of a frame all land in column 19.
    ''' </summary>
    Dim RX_Data(MAX_DATA + 1, 20) As Integer
    Dim RX_max_Data(MAX_DATA + 1) As Integer
    Dim RX_max_Data_counter(MAX_DATA + 1) As Integer
    ''' <summary>
    ''' Row the receive handler is filling; the row after it holds the oldest frame, which is where
    ''' a redraw starts.
    ''' </summary>
    Dim data_start_pointer As Integer

    ''' <summary>
    ''' Last plotted value of each channel, indexed 1 to 8, so each new point is joined to the one
    ''' before it.
    ''' </summary>
    Dim data_old(8) As Integer

    ''' <summary>
    ''' Column where the next received byte goes in the current row.
    ''' </summary>
    Dim rx_in_counter As Integer
    ''' <summary>
    ''' Delimiter state: 0 after any other byte, 1 after one 255, 2 after two 255s in a row, which
    ''' ends the frame.
    ''' </summary>
    Dim rx_in_state As Integer
    Dim Byte_RX_Count As Integer
#End Region

    Private Sub Form1_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' Draws the grid once before the first timer tick.
        Write_Spectrum()
        Timer1.Start()

        Dim sPortName As String
        Dim PortNames As String()
        PortNames = System.IO.Ports.SerialPort.GetPortNames()

        ' With no serial port the list stays empty.
        If PortNames.Length > 0 Then
            ComboBox1.Text = PortNames(0)
            For Each sPortName In PortNames
                ComboBox1.Items.Add(sPortName)
            Next

            ComboBox1.SelectedIndex = 0
            SerialPort1.PortName() = ComboBox1.Text
        End If

        data_start_pointer = 0

    End Sub

    ''' <summary>
    ''' Renders the whole display into an off-screen buffer and copies it to PictureBox1 in one
    ''' step, so a redraw does not flicker. It draws the grid, then, only while the port is open,
    ''' one segment per ring row for each ticked channel, then the clock and axis labels, and
    ''' finally disposes every drawing object it created.
    ''' </summary>
    Private Sub Write_Spectrum()
        Dim my_BufferedGraphicsContext As BufferedGraphicsContext
        Dim my_BufferedGraphics As BufferedGraphics
        Dim g1 As Graphics

        Dim pen_grid As New Pen(Color.LightGray, 1)
        Dim pen_ch1 As New Pen(Color.Yellow, 2)
        Dim pen_ch2 As New Pen(Color.Red, 2)
        Dim pen_ch3 As New Pen(Color.Aqua, 2)
        Dim pen_ch4 As New Pen(Color.Purple, 2)
        Dim pen_ch5 As New Pen(Color.Magenta, 2)
        Dim pen_ch6 As New Pen(Color.WhiteSmoke, 2)
        Dim pen_ch7 As New Pen(Color.YellowGreen, 2)
        Dim pen_ch8 As New Pen(Color.Blue, 2)


        Dim x_max_div_pix As Integer
        Dim y_max_div_pix As Integer
        Dim y_div_value As Decimal
        Dim x_div_value As Decimal
        Dim y_scale As Decimal
        Dim x_scale As Decimal
        Dim scale_value As Decimal
        Dim scale_step As Decimal

        Dim title_seperator As String
        Dim data_pointer As Integer

        Dim i_loop1 As Integer

        Dim font_y As Byte

        Dim font As Font

        font_y = 9

        font = New Font("Arial", font_y)
        title_seperator = "  "

        my_BufferedGraphicsContext = BufferedGraphicsManager.Current
        my_BufferedGraphicsContext.MaximumBuffer = New Size((PictureBox1.Width + 1), (PictureBox1.Height + 1))
        g1 = Graphics.FromHwnd(PictureBox1.Handle)
        my_BufferedGraphics = my_BufferedGraphicsContext.Allocate(g1, New Rectangle(0, 0, PictureBox1.Width, PictureBox1.Height))
        my_BufferedGraphics.Graphics.FillRectangle(Brushes.Black, 0, 0, PictureBox1.Width, PictureBox1.Height)

        ' Grid size inside the margins; an 800 by 400 box, for example, gives a 720 by 320 pixel
        ' grid.
        x_max_div_pix = PictureBox1.Width - 2 * box_delta_x
        y_max_div_pix = PictureBox1.Height - 2 * box_delta_y

        ' In that example each horizontal division is 320 / 8 = 40 pixels and each vertical one
        ' 720 / 10 = 72.
        y_div_value = y_max_div_pix / div_y
        x_div_value = x_max_div_pix / div_x

        ' Pixels per unit of value and per ring row: 320 / 1024 = 0.3125 and 720 / 1000 = 0.72 in
        ' the same example.
        y_scale = y_max_div_pix / MAX_DATA_VALUE
        x_scale = x_max_div_pix / MAX_DATA

        ' Both loops include their end values, drawing div_y + 1 and div_x + 1 lines so the grid
        ' is closed on every side.
        For i_loop1 = 0 To div_y
            my_BufferedGraphics.Graphics.DrawLine(pen_grid, box_delta_x, (y_div_value * i_loop1) + box_delta_y, x_max_div_pix + box_delta_x, (y_div_value * i_loop1) + box_delta_y)
        Next

        For i_loop1 = 0 To div_x
            my_BufferedGraphics.Graphics.DrawLine(pen_grid, (x_div_value * i_loop1) + box_delta_x, box_delta_y, (x_div_value * i_loop1) + box_delta_x, y_max_div_pix + box_delta_y)
        Next

        ' The receive handler fills RX_Data and moves data_start_pointer on another thread, so
        ' both hold this lock while they use them.
        SyncLock RX_Data
            If SerialPort1.IsOpen = True Then

                ' Starts at the row being written. The increment at the top of the loop moves to
                ' the row after it, the oldest, and the wrap past MAX_DATA keeps the walk inside
                ' the ring. After 1001 steps it ends on the row being written.
                data_pointer = data_start_pointer

                For i_loop1 = 0 To MAX_DATA

                    data_pointer = data_pointer + 1
                    If data_pointer > MAX_DATA Then
                        data_pointer = 0
                    End If

                    ' Each segment runs from the previous point at x minus x_scale to this row's
                    ' point, with the value inverted so larger values sit higher. Bytes 52 and 2
                    ' give 52 + 2 * 256 = 564, so y = (1024 - 564) * 0.3125 + 40 = 183.75 in the
                    ' example above.
                    If CheckBox1.Checked = True Then
                        ' channel 1
                        ' plot
                        my_BufferedGraphics.Graphics.DrawLine(pen_ch1, (((i_loop1 * x_scale) - x_scale) + box_delta_x), ((MAX_DATA_VALUE - data_old(1)) * y_scale) + box_delta_y, (i_loop1 * x_scale) + box_delta_x, ((MAX_DATA_VALUE - RX_Data(data_pointer, 0) - RX_Data(data_pointer, 1) * 256) * y_scale) + box_delta_y)
                    End If
                    If CheckBox2.Checked = True Then
                        ' channel 2
                        ' plot
                        my_BufferedGraphics.Graphics.DrawLine(pen_ch2, (((i_loop1 * x_scale) - x_scale) + box_delta_x), ((MAX_DATA_VALUE - data_old(2)) * y_scale) + box_delta_y, (i_loop1 * x_scale) + box_delta_x, ((MAX_DATA_VALUE - RX_Data(data_pointer, 2) - RX_Data(data_pointer, 3) * 256) * y_scale) + box_delta_y)
                    End If
                    If CheckBox3.Checked = True Then
                        ' channel 3
                        ' plot
                        my_BufferedGraphics.Graphics.DrawLine(pen_ch3, (((i_loop1 * x_scale) - x_scale) + box_delta_x), ((MAX_DATA_VALUE - data_old(3)) * y_scale) + box_delta_y, (i_loop1 * x_scale) + box_delta_x, ((MAX_DATA_VALUE - RX_Data(data_pointer, 4) - RX_Data(data_pointer, 5) * 256) * y_scale) + box_delta_y)
                    End If
                    If CheckBox4.Checked = True Then
                        ' channel 4
                        ' plot
                        my_BufferedGraphics.Graphics.DrawLine(pen_ch4, (((i_loop1 * x_scale) - x_scale) + box_delta_x), ((MAX_DATA_VALUE - data_old(4)) * y_scale) + box_delta_y, (i_loop1 * x_scale) + box_delta_x, ((MAX_DATA_VALUE - RX_Data(data_pointer, 6) - RX_Data(data_pointer, 7) * 256) * y_scale) + box_delta_y)
                    End If
                    If CheckBox5.Checked = True Then
                        ' channel 5
                        ' plot
                        my_BufferedGraphics.Graphics.DrawLine(pen_ch5, (((i_loop1 * x_scale) - x_scale) + box_delta_x), ((MAX_DATA_VALUE - data_old(5)) * y_scale) + box_delta_y, (i_loop1 * x_scale) + box_delta_x, ((MAX_DATA_VALUE - RX_Data(data_pointer, 8) - RX_Data(data_pointer, 9) * 256) * y_scale) + box_delta_y)
                    End If
                    If CheckBox6.Checked = True Then
                        ' channel 6
                        ' plot
                        my_BufferedGraphics.Graphics.DrawLine(pen_ch6, (((i_loop1 * x_scale) - x_scale) + box_delta_x), ((MAX_DATA_VALUE - data_old(6)) * y_scale) + box_delta_y, (i_loop1 * x_scale) + box_delta_x, ((MAX_DATA_VALUE - RX_Data(data_pointer, 10) - RX_Data(data_pointer, 11) * 256) * y_scale) + box_delta_y)
                    End If
                    If CheckBox7.Checked = True Then
                        ' channel 7
                        ' plot
                        my_BufferedGraphics.Graphics.DrawLine(pen_ch7, (((i_loop1 * x_scale) - x_scale) + box_delta_x), ((MAX_DATA_VALUE - data_old(7)) * y_scale) + box_delta_y, (i_loop1 * x_scale) + box_delta_x, ((MAX_DATA_VALUE - RX_Data(data_pointer, 12) - RX_Data(data_pointer, 13) * 256) * y_scale) + box_delta_y)
                    End If
                    If CheckBox8.Checked = True Then
                        ' channel 8
                        ' plot
                        my_BufferedGraphics.Graphics.DrawLine(pen_ch8, (((i_loop1 * x_scale) - x_scale) + box_delta_x), ((MAX_DATA_VALUE - data_old(8)) * y_scale) + box_delta_y, (i_loop1 * x_scale) + box_delta_x, ((MAX_DATA_VALUE - RX_Data(data_pointer, 14) - RX_Data(data_pointer, 15) * 256) * y_scale) + box_delta_y)
                    End If

                    ' Saved after every channel is drawn, so each channel's next segment starts
                    ' where this one ended, whether or not its box is ticked.
                    data_old(1) = RX_Data(data_pointer, 0) + RX_Data(data_pointer, 1) * 256
                    data_old(2) = RX_Data(data_pointer, 2) + RX_Data(data_pointer, 3) * 256
                    data_old(3) = RX_Data(data_pointer, 4) + RX_Data(data_pointer, 5) * 256
                    data_old(4) = RX_Data(data_pointer, 6) + RX_Data(data_pointer, 7) * 256
                    data_old(5) = RX_Data(data_pointer, 8) + RX_Data(data_pointer, 9) * 256
                    data_old(6) = RX_Data(data_pointer, 10) + RX_Data(data_pointer, 11) * 256
                    data_old(7) = RX_Data(data_pointer, 12) + RX_Data(data_pointer, 13) * 256
                    data_old(8) = RX_Data(data_pointer, 14) + RX_Data(data_pointer, 15) * 256

                Next

                ' Seeds the start of the next redraw's first segment from the row after the write
                ' row, where that walk begins if no frame arrives in between.
                data_old(1) = RX_Data(data_start_pointer + 1, 0) + RX_Data(data_start_pointer + 1, 1) * 256
                data_old(2) = RX_Data(data_start_pointer + 1, 2) + RX_Data(data_start_pointer + 1, 3) * 256
                data_old(3) = RX_Data(data_start_pointer + 1, 4) + RX_Data(data_start_pointer + 1, 5) * 256
                data_old(4) = RX_Data(data_start_pointer + 1, 6) + RX_Data(data_start_pointer + 1, 7) * 256
                data_old(5) = RX_Data(data_start_pointer + 1, 8) + RX_Data(data_start_pointer + 1, 9) * 256
                data_old(6) = RX_Data(data_start_pointer + 1, 10) + RX_Data(data_start_pointer + 1, 11) * 256
                data_old(7) = RX_Data(data_start_pointer + 1, 12) + RX_Data(data_start_pointer + 1, 13) * 256
                data_old(8) = RX_Data(data_start_pointer + 1, 14) + RX_Data(data_start_pointer + 1, 15) * 256

            End If
        End SyncLock

        ' Places the clock in the top margin at y = 20, with x backed off div_x * font_y = 90
        ' pixels, so 720 - 90 = 630 in the example.
        my_BufferedGraphics.Graphics.DrawString((TimeString & title_seperator & DateString), font, Brushes.White, 0 + x_max_div_pix - div_x * font_y, 20)

        ' 1024 \ 8 = 128, so the labels run 1024, 896, … 0, one per grid line.
        scale_step = MAX_DATA_VALUE \ div_y
        scale_value = MAX_DATA_VALUE

        For i_loop1 = 0 To div_y

            ' Each label is raised by the font size so it sits on its grid line; Str puts a
            ' leading space before a positive number.
            my_BufferedGraphics.Graphics.DrawString(Str(scale_value), font, Brushes.LightGray, 2 * 2.857142857, (y_div_value * i_loop1) + (box_delta_y - font_y))
            scale_value = scale_value - scale_step

        Next

        my_BufferedGraphics.Graphics.DrawString("Time", font, Brushes.White, 0 + x_max_div_pix + box_delta_x - font_y, y_max_div_pix + box_delta_y + font_y + 5)

        ' print X axis scale on the form
        scale_value = 0
        For i_loop1 = 0 To div_x

            ' These labels count grid divisions, 0 to 10, not ring rows.
            my_BufferedGraphics.Graphics.DrawString(Str(scale_value), font, Brushes.LightGray, (x_div_value * i_loop1) + box_delta_x - font_y, y_max_div_pix + box_delta_y)
            scale_value = scale_value + 1
        Next

        my_BufferedGraphics.Render(g1)

        ' Everything created here is released on each call, because this runs on every timer tick.
        my_BufferedGraphics.Dispose()
        g1.Dispose()
        font.Dispose()
        For Each pen_used As Pen In {pen_grid, pen_ch1, pen_ch2, pen_ch3, pen_ch4, pen_ch5, pen_ch6, pen_ch7, pen_ch8}
            pen_used.Dispose()
        Next

    End Sub

    ''' <summary>
    ''' Rebuilds the picture from the current box size without waiting for the next tick.
    ''' </summary>
    Private Sub Form1_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.SizeChanged

        Write_Spectrum()

    End Sub

    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick

        Write_Spectrum()

    End Sub

    ''' <summary>
    ''' Toggles the port. If the open fails, the error is shown and nothing else changes. On success
    ''' the combo box is locked and the timer runs. On close the timer stops, so the last picture
    ''' stays until a resize redraws it.
    ''' </summary>
    Private Sub Button6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button6.Click
        'Open Selected Port
        If SerialPort1.IsOpen = False Then

            Try
                SerialPort1.Open()
            Catch ex As Exception
                MsgBox(ex.Message)
                Exit Sub
            End Try
            Button6.Text = "CLOSE"
            Button6.BackColor = SystemColors.Control
            ' Locked while open, since a serial port's name cannot be changed while it is open.
            ComboBox1.Enabled = 0
            Byte_RX_Count = MAX_DATA
            Timer1.Enabled = 1
        Else
            ' Waits, for a second at most, until the receive handler has read every pending byte,
            ' and only then closes the port.
            Dim close_wait As Stopwatch = Stopwatch.StartNew()
            Do Until SerialPort1.BytesToRead = 0 Or close_wait.ElapsedMilliseconds > 1000
                Threading.Thread.Sleep(1)
            Loop
            Button6.Text = "OPEN"
            ComboBox1.Enabled = 1
            Button6.BackColor = Color.Red

            SerialPort1.Close()

            Timer1.Enabled = 0

        End If
    End Sub

    ''' <summary>
    ''' Runs on a serial port thread whenever bytes arrive. It reads exactly the count available on
    ''' entry. For each byte it advances the delimiter state, stores the byte in the current row
    ''' and, after the second of two consecutive 255 bytes, moves on to the next row.
    ''' </summary>
    Private Sub SerialPort1_DataReceived(ByVal sender As System.Object, ByVal e As System.IO.Ports.SerialDataReceivedEventArgs) Handles SerialPort1.DataReceived
        Dim i_loop1 As Integer
        Dim rx_length As Integer
        Dim rx_read_byte As Integer

        If SerialPort1.IsOpen = True Then

            rx_length = SerialPort1.BytesToRead


            SyncLock RX_Data
                For i_loop1 = 1 To rx_length

                    rx_read_byte = SerialPort1.ReadByte

                    ' Any two consecutive 255 bytes end a frame, whichever part of the stream they
                    ' come from. A third 255 starts a fresh count at state 1, because state 2 is
                    ' reset to 0 below.
                    If rx_read_byte = 255 Then
                        ' Tested before the state 0 case so that one 255 moves the state by one
                        ' step only; in the other order a single byte would go from 0 to 2.
                        If rx_in_state = 1 Then
                            rx_in_state = 2
                        End If
                        If rx_in_state = 0 Then
                            rx_in_state = 1
                        End If
                    Else
                        rx_in_state = 0
                    End If

                    ' Delimiters are stored too: 16 data bytes followed by 255, 255 fill columns 0
                    ' to 17 before the row advances.
                    RX_Data(data_start_pointer, rx_in_counter) = rx_read_byte

                    rx_in_counter = rx_in_counter + 1
                    ' Caps the column at 19, so the extra bytes of a long frame keep overwriting
                    ' the last column and never run past the row.
                    If rx_in_counter = 20 Then
                        rx_in_counter = (20 - 1)
                    End If

                    If rx_in_state = 2 Then
                        rx_in_state = 0
                        rx_in_counter = 0

                        ' Wraps after row 1000, so new frames overwrite the oldest ones.
                        data_start_pointer = data_start_pointer + 1
                        If data_start_pointer > MAX_DATA Then
                            data_start_pointer = 0
                        End If

                    End If


                Next
            End SyncLock

        End If
    End Sub

    Private Sub ComboBox1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox1.SelectedIndexChanged

        ' Takes effect the next time the port is opened.
        SerialPort1.PortName() = ComboBox1.Text

    End Sub

    Private Sub GroupBox1_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GroupBox1.Enter
    End Sub

    ''' <summary>
    ''' Left empty: Write_Spectrum reads each checkbox state on every redraw.
    ''' </summary>
    Private Sub CheckBox1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox1.CheckedChanged
    End Sub

End Class
