' Lets the user edit the site's latitude and longitude as degrees, minutes, seconds and a
' hemisphere letter, jog the motors with a one-byte direction command while a button is held down,
' and view or clear a trace log. On load the decimal coordinates are split into the text boxes,
' and a background thread starts that, once per UTC second, works out the Julian date and local
' sidereal time from the current longitude and posts them to labels through Invoke. Editing any
' coordinate box rebuilds m_longitude and m_latitude straight away, so the clock follows the
' edits. Cancel puts back the values saved at load, and each way of closing the dialog aborts the
' clock thread.
Imports ASCOM.Interface
Imports ASCOM.Helper

Public Class SetupDialogForm

#Region "Déclaration des variables"

    ''' <summary>
    ''' Decimal degrees, negative for south latitude and west longitude; the W and S letters in Lo4
    ''' and La4 carry that sign.
    ''' </summary>
    Public m_latitude As Double
    Public m_longitude As Double
    ''' <summary>
    ''' Cleared when a motor write returns nonzero or throws; nothing in this form sets it back to
    ''' True.
    ''' </summary>
    Public m_Connected As Boolean
    Public m_Trace As Boolean
    ''' <summary>
    ''' Clock thread running Thread_HeureSiderale from Load until the dialog closes.
    ''' </summary>
    Private trdclock As Threading.Thread
    ''' <summary>
    ''' Coordinates as they were on entry, kept so Cancel can undo edits made in the text boxes.
    ''' </summary>
    Private oldLongitude As Double
    Private oldLatitude As Double
    ''' <summary>
    ''' Unsigned degree, minute and second parts of the longitude, mirrored by the Lo1 to Lo3 boxes;
    ''' lo4val holds the E or W letter.
    ''' </summary>
    Private lo1val, lo2val, lo3val As Integer
    Private lo4val As String
    Private la1val, la2val, la3val As Integer
    Private la4val As String
    Public m_tracelog As String
    ''' <summary>
    ''' Working values of Heure_Siderale, which the clock thread reads after each call: HSL ends as
    ''' local sidereal time in hours and JD2 as the Julian date.
    ''' </summary>
    Private HR, DD, DY, YY, MM, GR, JD, JD2, T, SS, ST, GSTH, GSTM, GSTS, SA, HSL As Double
    Private Polaris As Double
    Private d As Date
    ''' <summary>
    ''' Whole hours, minutes and seconds for display, reused for the sidereal time and then for the
    ''' Polaris value.
    ''' </summary>
    Private TSH, TSM, TSS As Integer

#End Region

#Region "Formulaire de configuration"

    ''' <summary>
    ''' Saves the entry coordinates, splits them into the boxes, sizes the form for the trace
    ''' setting and starts the clock thread.
    ''' </summary>
    Private Sub SetupDialogForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Gestion coordonnées
        oldLongitude = m_longitude
        oldLatitude = m_latitude

        ' Gestion trace
        CheckTrace.Checked = m_Trace
        ' The taller height leaves room for the trace box below the other controls.
        If m_Trace Then Me.Height = 343 + 136 Else Me.Height = 320

        ' Première coordonnées :
        If m_longitude < 0 Then lo4val = "W" Else lo4val = "E"
        If m_latitude < 0 Then la4val = "S" Else la4val = "N"

        ' Splits the absolute value of decimal degrees into degrees, minutes and seconds, the sign
        ' being shown by W and S. For example 2.5125 gives 2, then 0.5125 × 60 = 30.75 so 30
        ' minutes, then 0.75 × 60 = 45 seconds; -2.5125 gives the same with W.
        lo1val = Math.Floor(Math.Abs(m_longitude))
        lo2val = Math.Floor((Math.Abs(m_longitude) - Math.Floor(Math.Abs(m_longitude))) * 60)
        If lo2val >= 60 Then
            lo2val = lo2val - 60
            lo1val = lo1val + 1
        End If
        ' Assigning to an Integer rounds, so seconds can come out as 60. This carries that into
        ' the minutes, and 60 minutes on into the degrees.
        lo3val = Math.Abs((Math.Abs(m_longitude) - Math.Floor(Math.Abs(m_longitude))) * 60 - lo2val) * 60
        If lo3val >= 60 Then
            lo3val = lo3val - 60
            lo2val = lo2val + 1
            If lo2val >= 60 Then lo2val = lo2val - 60 : lo1val = lo1val + 1
        End If

        ' Latitude is split with the same steps as the longitude above.
        la1val = Math.Floor(Math.Abs(m_latitude))
        la2val = Math.Floor((Math.Abs(m_latitude) - Math.Floor(Math.Abs(m_latitude))) * 60)
        If la2val >= 60 Then
            la2val = la2val - 60
            la1val = la1val + 1
        End If
        la3val = Math.Abs((Math.Abs(m_latitude) - Math.Floor(Math.Abs(m_latitude))) * 60 - la2val) * 60
        If la3val >= 60 Then
            la3val = la3val - 60
            la2val = la2val + 1
            If la2val >= 60 Then la2val = la2val - 60 : la1val = la1val + 1
        End If

        ' Affichage des coordonnées
        Lo1.Text = lo1val
        ' Each Text assignment here raises that box's TextChanged handler when the text changes,
        ' which reruns Calc_Coords; from then on m_longitude and m_latitude hold the values
        ' rounded to whole seconds, with the sign taken from the Lo4 and La4 text.
        Lo2.Text = lo2val
        Lo3.Text = lo3val
        Lo4.Text = lo4val

        La1.Text = la1val
        La2.Text = la2val
        La3.Text = la3val
        La4.Text = la4val

        ' Trace
        TextTrace.Text = m_tracelog
        ' The box shows the log passed in by the caller, and only while tracing is on.
        TextTrace.Visible = m_Trace

        ' Affichage de l'heure :
        ' Application de thread pour la libération d'UI
        trdclock = New Threading.Thread(AddressOf Thread_HeureSiderale)
        ' A background thread does not keep the process running if the window goes away without
        ' stopping it.
        trdclock.IsBackground = True
        trdclock.Start()
    End Sub

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        ' The clock is stopped before closing so it no longer calls Invoke on this form.
        trdclock.Abort(0)
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        trdclock.Abort(0)
        ' Restaure original coordonnées si cancel
        m_longitude = oldLongitude
        m_latitude = oldLatitude
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub SetupDialogForm_FormClosed(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
        ' The window's close button ends the dialog without OK or Cancel, so the clock thread is
        ' stopped here too.
        trdclock.Abort(0)
    End Sub

    ''' <summary>
    ''' Opens the web page in the default browser; a Win32Exception with this one error code shows
    ''' its message, any other Win32Exception is dropped silently, and other exceptions are shown.
    ''' </summary>
    Private Sub ShowAscomWebPage(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PictureBox1.Click, PictureBox1.DoubleClick
        ' Make connection to ASCOM web page
        Try
            System.Diagnostics.Process.Start("http://ascom-standards.org/")
        Catch noBrowser As System.ComponentModel.Win32Exception
            If noBrowser.ErrorCode = -2147467259 Then
                MessageBox.Show(noBrowser.Message)
            End If
        Catch other As System.Exception
            MessageBox.Show(other.Message)
        End Try
    End Sub

    Private Sub Titre_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Titre.Click
        Try
            ' Same handling as ShowAscomWebPage, for a different web address.
            System.Diagnostics.Process.Start("http://www.fensatia.example/")
        Catch noBrowser As System.ComponentModel.Win32Exception
            If noBrowser.ErrorCode = -2147467259 Then
                MessageBox.Show(noBrowser.Message)
            End If
        Catch other As System.Exception
            MessageBox.Show(other.Message)
        End Try
    End Sub

#End Region

#Region "Boutons Test"

    ''' <summary>
    ''' Each MouseDown colours its button and sends that direction's motor byte; green is used for
    ''' north and south, orange for diagonals, red for east and west.
    ''' </summary>
    Private Sub Nord_Down(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Nord.MouseDown
        Nord.BackColor = Color.LightGreen
        Call GoDirection(0, -1)
    End Sub

    Private Sub NordEst_Down(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NordEst.MouseDown
        NordEst.BackColor = Color.Orange
        Call GoDirection(0, 2)
    End Sub

    Private Sub NordOuest_Down(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NordOuest.MouseDown
        NordOuest.BackColor = Color.Orange
        Call GoDirection(0, 3)
    End Sub

    Private Sub Sud_Down(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Sud.MouseDown
        Sud.BackColor = Color.LightGreen
        Call GoDirection(1, -1)
    End Sub

    Private Sub SudEst_Down(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SudEst.MouseDown
        SudEst.BackColor = Color.Orange
        Call GoDirection(1, 2)
    End Sub

    Private Sub SudOuest_Down(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SudOuest.MouseDown
        SudOuest.BackColor = Color.Orange
        Call GoDirection(1, 3)
    End Sub

    Private Sub Est_Down(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Est.MouseDown
        Est.BackColor = Color.Red
        Call GoDirection(2, -1)
    End Sub

    Private Sub Ouest_Down(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Ouest.MouseDown
        Ouest.BackColor = Color.Red
        Call GoDirection(3, -1)
    End Sub

    ''' <summary>
    ''' Each MouseUp greys its button and sends the stop byte, so motors run only while the mouse
    ''' button is held.
    ''' </summary>
    Private Sub Nord_Up(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Nord.MouseUp
        Nord.BackColor = Color.LightGray
        Call StopMoteur()
    End Sub

    Private Sub NordEst_Up(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NordEst.MouseUp
        NordEst.BackColor = Color.LightGray
        Call StopMoteur()
    End Sub

    Private Sub NordOuest_Up(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NordOuest.MouseUp
        NordOuest.BackColor = Color.LightGray
        Call StopMoteur()
    End Sub

    Private Sub Est_Up(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Est.MouseUp
        Est.BackColor = Color.LightGray
        Call StopMoteur()
    End Sub

    Private Sub Ouest_Up(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Ouest.MouseUp
        Ouest.BackColor = Color.LightGray
        Call StopMoteur()
    End Sub

    Private Sub Sud_Up(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Sud.MouseUp
        Sud.BackColor = Color.LightGray
        Call StopMoteur()
    End Sub

    Private Sub SudEst_Up(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SudEst.MouseUp
        SudEst.BackColor = Color.LightGray
        Call StopMoteur()
    End Sub

    Private Sub SudOuest_Up(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SudOuest.MouseUp
        SudOuest.BackColor = Color.LightGray
        Call StopMoteur()
    End Sub

#End Region

#Region "Interface moteurs"

    ''' <summary>
    ''' Writes one zero byte, which clears every direction bit set by GoDirection.
    ''' </summary>
    Private Sub StopMoteur()
        Dim lpBytesWritten As Integer
        Dim y As Integer
        Try
            y = D2XX_Unit_NET.FT_Write_Bytes(D2XX_Unit_NET.FT_Handle, 0, 1, lpBytesWritten)
            If y <> 0 Then m_Connected = False
        Catch ex As Exception
            m_Connected = False
        End Try
    End Sub

    ''' <summary>
    ''' Maps each direction code to one bit (0 to 128, 1 to 64, 2 to 16, 3 to 32) and adds the two;
    ''' any other code, such as -1, adds nothing. For example NordEst passes (0, 2), giving 128 + 16
    ''' = 144, and Nord passes (0, -1), giving 128.
    ''' </summary>
    Private Sub GoDirection(ByVal Direction As Integer, ByVal Direction2 As Integer)
        Dim mot1 As Integer
        If Direction = 2 Then
            mot1 = 16
        ElseIf Direction = 3 Then
            mot1 = 32
        ElseIf Direction = 1 Then
            mot1 = 64
        ElseIf Direction = 0 Then
            mot1 = 128
        End If
        Dim mot2 As Integer
        If Direction2 = 2 Then
            mot2 = 16
        ElseIf Direction2 = 3 Then
            mot2 = 32
        ElseIf Direction2 = 1 Then
            mot2 = 64
        ElseIf Direction2 = 0 Then
            mot2 = 128
        End If

        Dim lpBytesWritten As Integer
        Dim y As Integer
        Try
            ' The largest sum, two different bits, is 192, so the value fits in a Byte.
            Dim AMotor As Byte = CType(mot1 + mot2, Byte)
            y = D2XX_Unit_NET.FT_Write_Bytes(D2XX_Unit_NET.FT_Handle, AMotor, 1, lpBytesWritten)
            If y <> 0 Then m_Connected = False
        Catch ex As Exception
            m_Connected = False
        End Try
    End Sub

#End Region

#Region "Coordonnées"

    ''' <summary>
    ''' Rebuilds decimal degrees from the integer parts, for example 2, 30, 45 with W gives 2 + 0.5
    ''' + 0.0125 = 2.5125, then -2.5125. Any letter other than W or S counts as east or north.
    ''' </summary>
    Private Sub Calc_Coords()
        m_longitude = lo1val + lo2val / 60 + lo3val / 3600
        If Lo4.Text = "W" Then m_longitude = -m_longitude
        m_latitude = la1val + la2val / 60 + la3val / 3600
        If La4.Text = "S" Then m_latitude = -m_latitude
    End Sub

    ''' <summary>
    ''' Non-numeric or empty text is replaced by the last good value, which raises this handler
    ''' again with text that parses. A minus sign is dropped by Math.Abs, since the sign comes only
    ''' from Lo4.
    ''' </summary>
    Private Sub Lo1_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Lo1.TextChanged
        Dim i As Integer
        If Integer.TryParse(Lo1.Text, i) Then
            lo1val = Math.Abs(Integer.Parse(Lo1.Text))
            Call Calc_Coords()
        Else
            Lo1.Text = lo1val
        End If
    End Sub

    Private Sub Lo2_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Lo2.TextChanged
        Dim i As Integer
        If Integer.TryParse(Lo2.Text, i) Then
            lo2val = Math.Abs(Integer.Parse(Lo2.Text))
            Call Calc_Coords()
        Else
            Lo2.Text = lo2val
        End If
    End Sub

    Private Sub Lo3_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Lo3.TextChanged
        Dim i As Integer
        If Integer.TryParse(Lo3.Text, i) Then
            lo3val = Math.Abs(Integer.Parse(Lo3.Text))
            Call Calc_Coords()
        Else
            Lo3.Text = lo3val
        End If
    End Sub

    ''' <summary>
    ''' The letter is copied as typed, with no check; only W makes the longitude negative.
    ''' </summary>
    Private Sub Lo4_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Lo4.TextChanged
        lo4val = Lo4.Text
        Call Calc_Coords()
    End Sub

    ''' <summary>
    ''' Same parse-or-revert rule as Lo1, for the latitude degrees.
    ''' </summary>
    Private Sub La1_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles La1.TextChanged
        Dim i As Integer
        If Integer.TryParse(La1.Text, i) Then
            la1val = Math.Abs(Integer.Parse(La1.Text))
            Call Calc_Coords()
        Else
            La1.Text = la1val
        End If
    End Sub

    Private Sub La2_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles La2.TextChanged
        Dim i As Integer
        If Integer.TryParse(La2.Text, i) Then
            la2val = Math.Abs(Integer.Parse(La2.Text))
            Call Calc_Coords()
        Else
            La2.Text = la2val
        End If
    End Sub

    Private Sub La3_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles La3.TextChanged
        Dim i As Integer
        If Integer.TryParse(La3.Text, i) Then
            la3val = Math.Abs(Integer.Parse(La3.Text))
            Call Calc_Coords()
        Else
            La3.Text = la3val
        End If
    End Sub

    Private Sub La4_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles La4.TextChanged
        la4val = La4.Text
        Call Calc_Coords()
    End Sub

#End Region

#Region "Temps sidéral"

    ''' <summary>
    ''' Polls the UTC clock every 50 ms but only recomputes when the second changes, so labels
    ''' update once per second. lastsec starts at 0, so a start during second 0 waits for the next
    ''' second.
    ''' </summary>
    Private Sub Thread_HeureSiderale()
        Dim lastsec As Integer
        While True
            d = DateTime.UtcNow
            ' Skips straight to the sleep when the second is unchanged.
            If d.Second = lastsec Then GoTo lappsleep
            lastsec = d.Second
            Call Heure_Siderale(d)
            TSH = Math.Floor(HSL)
            TSM = Math.Floor((HSL - Math.Floor(HSL)) * 60)
            ' Seconds are truncated like the minutes, so that they never show as 60.
            TSS = Math.Floor(((HSL - Math.Floor(HSL)) * 60 - TSM) * 60)
            ' The labels belong to the window's thread, which sets them while this thread waits.
            Me.Invoke(New MethodInvoker(Sub() LabGMT.Text = Format(d.Hour, "00") & " : " & Format(d.Minute, "00") & " : " & Format(d.Second, "00")))
            ' Invoke waits for the window's thread, so each label shows the values current at that
            ' moment.
            Me.Invoke(New MethodInvoker(Sub() LabJJ.Text = JD2))
            Me.Invoke(New MethodInvoker(Sub() LabHSL.Text = Format(TSH, "00") & " : " & Format(TSM, "00") & " : " & Format(TSS, "00")))
            ' A fixed 2 h 31 m 48.7 s is subtracted from the local sidereal time, and a negative
            ' result gets 24 h added to stay between 0 and 24.
            Polaris = 2 + 31 / 60 + 48.7 / 3600 'Value for 2010
            Polaris = HSL - Polaris
            If Polaris < 0.0 Then Polaris = Polaris + 24.0
            TSH = Math.Floor(Polaris)
            TSM = Math.Floor((Polaris - Math.Floor(Polaris)) * 60)
            TSS = Math.Floor(((Polaris - Math.Floor(Polaris)) * 60 - TSM) * 60)
            Me.Invoke(New MethodInvoker(Sub() LabPOL.Text = Format(TSH, "00") & " : " & Format(TSM, "00") & " : " & Format(TSS, "00")))
lappsleep:
            Sleep(50)
        End While
    End Sub

    ''' <summary>
    ''' Computes the Julian date from the UTC date, then Greenwich sidereal time at 0 h, adds the
    ''' elapsed time scaled to sidereal rate, and shifts by longitude to get local sidereal time in
    ''' HSL.
    ''' </summary>
    Private Sub Heure_Siderale(ByVal d As Date)
        HR = d.Hour + d.Minute / 60 + d.Second / 3600
        DD = d.Day + HR / 24
        DY = Math.Floor(DD)
        YY = d.Year
        MM = d.Month
        ' January and February count as months 13 and 14 of the previous year, so month 2 of year
        ' Y becomes 14 of year Y - 1.
        If MM < 3 Then
            YY = YY - 1
            MM = MM + 12
        End If
        ' Year, month and day are packed into one number so a single comparison orders the date
        ' against the threshold. At or after it GR applies the century correction, for example YY
        ' 1999 gives 2 - 19 + 4 = -13.
        If (YY + MM / 100 + DY / 10000) >= 1582.1015 Then
            GR = 2 - Math.Floor(YY / 100) + Math.Floor(Math.Floor(YY / 100) / 4)
        Else
            GR = 0
        End If
        ' DY is the whole day, so JD is the Julian date at 0 h UTC; JD2 then adds the hours for
        ' display.
        JD = Math.Floor(365.25 * YY) + Math.Floor(30.6001 * (MM + 1)) + DY + 1720994.5 + GR
        JD2 = JD + HR / 24
        ' T counts Julian centuries of 36525 days from day 2415020, and SS is the sidereal time at
        ' 0 h in hours, usually larger than 24.
        T = (JD - 2415020) / 36525
        SS = 6.6460656 + 2400.051 * T + 0.00002581 * T * T
        ' Keeps only the remainder of SS over 24 hours, for example SS 30.5 gives 30.5 / 24 =
        ' 1.2708, and the fraction 0.2708 times 24 is 6.5 hours.
        ST = (SS / 24 - Math.Floor(SS / 24)) * 24
        GSTH = Math.Floor(ST)
        GSTM = Math.Floor((ST - Math.Floor(ST)) * 60)
        GSTS = ((ST - Math.Floor(ST)) * 60 - GSTM) * 60
        ' The fraction of DD times 24 is the UTC hour of day, scaled by the sidereal rate of about
        ' 1.0027.
        SA = ST + (DD - Math.Floor(DD)) * 24 * 1.002737908
        ' add in your local longitude, convert to hours, and adjust for time
        SA = SA + m_longitude / 15
        ' Longitude over 15 is in hours, so -30 degrees gives -2 h. One negative result is lifted
        ' by 24, and anything above 24 is cut down by whole days, leaving SA between 0 and 24.
        If SA < 0.0 Then SA = SA + 24.0
        While SA > 24.0
            SA = SA - 24.0
        End While
        HSL = SA
    End Sub


#End Region

#Region "Affichage de la trace utilisée pour une analyse en cas de problème"


    ''' <summary>
    ''' Turns tracing on or off, shows or hides the trace box and its clear button, and resizes the
    ''' form as Load does.
    ''' </summary>
    Private Sub CheckTrace_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckTrace.CheckedChanged
        m_Trace = CheckTrace.Checked
        TextTrace.Visible = m_Trace
        ButtEfface.Visible = m_Trace
        If m_Trace Then Me.Height = 343 + 136 Else Me.Height = 320
    End Sub

    ''' <summary>
    ''' Empties both the stored log and the box showing it.
    ''' </summary>
    Private Sub ButtEfface_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtEfface.Click
        m_tracelog = ""
        TextTrace.Text = m_tracelog
    End Sub

#End Region

End Class
