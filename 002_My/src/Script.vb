' Drives a grid of numbered outputs from a Windows Forms panel. Each label's BackColor is the only
' record of its state, and a click toggles a label between unused and armed. The buttons only post
' a word into Command; a background worker polls it, runs Start, Reset or Sequence, then clears
' it, so a new command is taken only after the last one ends. Every command ends in
' SendDataString, which turns the labels into '0'/'1' characters and clocks them through three
' MemoryMappedFiles slots. The worker reaches the form only through Form1.Invoke, so Main builds
' and shows the form before the first send.
Imports System.Threading
Imports System.Threading.Thread
Imports System.ComponentModel
Imports System.Windows.Forms
Imports System.Drawing
Imports System.Globalization


Module Script

' ===== Options =====================================================
    Dim NumRele           As Integer = 32
    ''' <summary>
    ''' InitializeComponents rounds NumRele and LabelsPerRow down to multiples of 8, minimum 8 (20
    ''' becomes 16). Every data string has exactly NumRele characters.
    ''' </summary>
    Dim LabelsPerRow      As Integer = 16
    Dim LabelSizeX        As Integer = 40
    Dim LabelSizeY        As Integer = 40

    ''' <summary>
    ''' These are slot numbers for MemoryMappedFiles.WriteSlot. SlotData carries each bit, SlotClock
    ''' toggles once per bit, and SlotStore goes high after the last bit; the watchdog also pulses
    ''' SlotStore.
    ''' </summary>
    Dim SlotStore         As Integer =  1
    Dim SlotData          As Integer =  2
    Dim SlotClock         As Integer =  3
    ''' <summary>
    ''' One clock half lasts this long, so one bit costs 2*DelayMillisec; with 32 outputs a full
    ''' send takes about 32*4*2 = 256 ms plus the final store pause.
    ''' </summary>
    Dim DelayMillisec     As Integer =  4

    ''' <summary>
    ''' When enabled, waits are filled with store-slot pulses, each made of a high half and a low
    ''' half of WatchDogPulsesMillisec.
    ''' </summary>
    Dim WatchDogEnabled        As Boolean = false
    Dim WatchDogPulsesMillisec As Integer = 100

    ''' <summary>
    ''' States move Unused -&gt; Armed by click, Armed -&gt; ON when sent, ON -&gt; Used at the next
    ''' send, and only a reset returns labels to Unused. The code compares BackColor against these
    ''' values, so they must all differ.
    ''' </summary>
    Dim ColorUsed    As Color = Color.Orange
    Dim ColorON      As Color = Color.Red
    Dim ColorArmed   As Color = Color.Yellow
    Dim ColorUnused  As Color = Color.White
    Dim ColorBack    As Color = Color.LightYellow
    Dim ColorText    As Color = Color.Black

' ===== Controls ===================================================
    Dim WithEvents Form1      As Form
    Dim Label1                As New Label
    ''' <summary>
    ''' Stays empty until InitializeComponents resizes it to NumRele; label i shows the text i+1.
    ''' </summary>
    Dim              LabelArray(-1)   As Label

    Dim WithEvents Button1    As New Button
    Dim WithEvents Button2    As New Button
    Dim WithEvents Button3    As New Button

    Dim WithEvents TrackBar1  As New TrackBar
    Dim WithEvents TrackBar2  As New TrackBar
    Dim Label2                As New Label
    Dim Label3                As New Label

' ===== Windows API ===================================================
    Public Declare Function timeBeginPeriod Lib "winmm.dll" (ByVal uPeriod As Int32) As Int32
    Public Declare Function timeEndPeriod Lib "winmm.dll" (ByVal uPeriod As Int32) As Int32

' ===== Worker thread ================================================
    Dim WorkerThread    As Threading.Thread
    ''' <summary>
    ''' Acts as a single-slot mailbox between the UI thread and the worker. "" means idle, and
    ''' handlers set it only while idle. The worker clears it after the command has fully run, so
    ''' clicks during a run are dropped.
    ''' </summary>
    Dim Command         As String = ""


'=========================================================================================
' MAIN
'=========================================================================================

    Sub Main(ByVal s() As String)
        ' Prevents a second form from being built if Main is entered again.
        If Form1 IsNot Nothing Then Exit Sub

        Form1 = New Form

        InitializeComponents()

        ' The memory-mapped slots must be ready before the first SendDataString below.
        MemoryMappedFiles.MemoryMappedFile_Init()

        ' Asks Windows for 1 ms timer resolution, so the short Thread.Sleep calls used for
        ' clocking come close to DelayMillisec. It is paired with timeEndPeriod on closing.
        timeBeginPeriod (1)

        ' Starts from a known state: all labels Unused and an all-zero string clocked out.
        ' Form1.Invoke runs directly here because this is the form's own thread.
        SendEmptyDataString()

        StartThread()

        ' The form is shown modelessly, so this loop pumps its messages until it closes.
        While Form1.Visible
            Application.DoEvents()
            Threading.Thread.Sleep(10)
        End While
    End Sub


    ''' <summary>
    ''' The order matters. The worker stops first so it cannot clock data at the same time, then
    ''' zeros are sent so the outputs are left off.
    ''' </summary>
    Sub Form1_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Form1.Closing
        StopThread()
        SendEmptyDataString()
        timeEndPeriod (1)
    End Sub


    Sub Button1_GotFocus (sender As Object, e As EventArgs) Handles Button1.GotFocus
        ' Moves focus off the Start button whenever it receives focus.
        Label1.Focus
    End Sub

    Sub Button1_MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs) Handles Button1.MouseDown
        ' A press is ignored while any command is pending or running.
        If Command <> "" Then Exit Sub
        Command = "START"
    End Sub
    Sub Button2_MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs) Handles Button2.MouseDown
        If Command <> "" Then Exit Sub
        Command = "RESET"
    End Sub
    Sub Button3_MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs) Handles Button3.MouseDown
        if Command <> "" Then Exit Sub
        Command = "SEQUENCE"
    End Sub

    Sub TrackBar1_ValueChanged(ByVal sender As Object, ByVal e As EventArgs) Handles TrackBar1.ValueChanged
        If Command <> "" Then Exit Sub
        Label1.Text = "Progress initial time = " & SpeedToString (TrackBar1.Value)
    End Sub
    Sub TrackBar2_ValueChanged(ByVal sender As Object, ByVal e As EventArgs) Handles TrackBar2.ValueChanged
        If Command <> "" Then Exit Sub
        Label1.Text = "Progress final time = " & SpeedToString (TrackBar2.Value)
    End Sub

    ''' <summary>
    ''' Adds the wait from SpeedToDelay to the time of one full send and formats the result in
    ''' seconds: whole seconds from 2 s up, one decimal below. For example, speed 5 gives 1200 + 256
    ''' = 1456 ms, shown as "1.5 Sec". Speed 1 gives 20256 ms, shown as "20 Sec".
    ''' </summary>
    Function SpeedToString(ByVal speed As Integer) As String
        Dim T As Single
        T = SpeedToDelay(speed)
        T = T + (NumRele * DelayMillisec * 2)

        T = T / 1000

        If T >= 2 Then
            SpeedToString = T.ToString("0",    CultureInfo.InvariantCulture) & " Sec"
        Else
            SpeedToString = T.ToString("0.0",  CultureInfo.InvariantCulture) & " Sec"
        End If

    End Function

'=========================================================================================
'  * BUILD FORM
'=========================================================================================

    Sub InitializeComponents()
        Application.EnableVisualStyles()

        Form1.SuspendLayout()

        '==  Rele =========================================================================
        NumRele = (NumRele \ 8) * 8
        If NumRele < 8 Then NumRele = 8

        LabelsPerRow = (LabelsPerRow \ 8) * 8
        If LabelsPerRow < 8 Then LabelsPerRow = 8

        ReDim LabelArray (NumRele -1)
        InitializeLabels()

        Dim FormSizeX       As Integer = LabelArray(NumRele - 1).Right
        Dim FormSizeY       As Integer = LabelArray(NumRele - 1).Bottom

        '==  Form  ========================================================================
        With Form1
            .Text               = "Pribevel Script - Rele Driver V5"
            .ClientSize         = New Size(FormSizeX + 12,  FormSizeY + 120)
            .StartPosition      = FormStartPosition.CenterScreen
            .FormBorderStyle    = FormBorderStyle.Fixed3D
            .MaximizeBox        = False
            .BackColor          = ColorBack
            .KeyPreview         = True
        End With

        With Label1
            .BorderStyle    = BorderStyle.Fixed3D
            .ForeColor      = ColorText
            .BackColor      = ColorUnused
            .Location       = New Point(10, 10)
            .Font           = New Font("Arial", 12)
            .Size           = New Size(FormSizeX - 8, 21)
            Form1.Controls.Add (Label1)
        End With

        '==  Button  ======================================================================
        With Button1
            .BackColor      = ColorUnused
            .ForeColor      = ColorText
            .Location       = New Point(10, FormSizeY + 8)
            .Font           = New Font("Arial", 12)
            .Size           = New Size(FormSizeX - 98, 50)
            .Text           = "Start"
            .TabStop        = False
            Form1.Controls.Add (Button1)
        End With

        With Button2
            .BackColor      = ColorUnused
            .ForeColor      = ColorText
            .Location       = New Point(FormSizeX - 82, FormSizeY + 8)
            .Font           = New Font("Arial", 12)
            .Size           = New Size(86, 50)
            .Text           = "Reset"
            .TabStop        = False
            Form1.Controls.Add (Button2)
        End With

        With Button3
            .BackColor      = ColorUnused
            .ForeColor      = ColorText
            .Location       = New Point(160, FormSizeY + 64)
            .Font           = New Font("Arial", 12)
            .Size           = New Size(FormSizeX - 308, 50)
            .Text           = "Progressive sequence"
            .TabStop        = False
            Form1.Controls.Add (Button3)
        End With
        TrackBar1.Location      = New Point(10, FormSizeY + 64)
        TrackBar1.AutoSize      = False
        TrackBar1.Size          = New Size(150, 30)
        TrackBar1.Orientation   = Orientation.Horizontal
        TrackBar1.TickStyle     = TickStyle.TopLeft
        TrackBar1.Maximum       = 9
        TrackBar1.Minimum       = 1
        TrackBar1.TickFrequency = 1
        TrackBar1.LargeChange   = 1
        TrackBar1.Value         = 5
        Form1.Controls.Add (TrackBar1)

        TrackBar2.Location      = New Point(FormSizeX - 140, FormSizeY + 64)
        TrackBar2.AutoSize      = False
        TrackBar2.Size          = New Size(150, 30)
        TrackBar2.Orientation   = Orientation.Horizontal
        TrackBar2.TickStyle     = TickStyle.TopLeft
        TrackBar2.Maximum       = 9
        TrackBar2.Minimum       = 1
        TrackBar2.TickFrequency = 1
        TrackBar2.LargeChange   = 1
        TrackBar2.Value         = 5
        Form1.Controls.Add (TrackBar2)

        With Label2
            .BorderStyle    = BorderStyle.None
            .ForeColor      = ColorText
            .BackColor      = Color.Transparent
            .Location       = New Point(16, FormSizeY + 94)
            .Font           = New Font("Arial", 11)
            .Size           = New Size(160, 21)
            .Text           = "Slow                 Fast"
            Form1.Controls.Add (Label2)
        End With
        With Label3
            .BorderStyle    = BorderStyle.None
            .ForeColor      = ColorText
            .BackColor      = Color.Transparent
            .Location       = New Point(FormSizeX - 132, FormSizeY + 94)
            .Font           = New Font("Arial", 11)
            .Size           = New Size(160, 21)
            .Text           = "Slow                 Fast"
            Form1.Controls.Add (Label3)
        End With

        Form1.ResumeLayout()
        Form1.PerformLayout()
        Form1.Show()
    End Sub

    ''' <summary>
    ''' Lays labels out in LabelsPerRow columns at a 42-pixel pitch, starting at (10, 40) below
    ''' Label1. With 16 per row, index 17 sits in column 1, row 1, at (52, 82).
    ''' </summary>
    Sub InitializeLabels()
        Dim i As Integer
        For i = 0 To LabelArray.Length - 1
            LabelArray(i) = New Label
            Form1.Controls.Add ( LabelArray(i) )
            With LabelArray(i)
                .ForeColor      = ColorText
                .BackColor      = ColorUnused
                .BorderStyle    = BorderStyle.Fixed3D
                .Size           = New Size (LabelSizeX, LabelSizeY)
                .Location       = New Point(10 + (LabelSizeX + 2) * (i Mod LabelsPerRow),
                                            40 + (LabelSizeY + 2) * (i \ LabelsPerRow))
                .Font           = New Font("Arial",12)
                ' The number text is also the 1-based output number that ClickHandler reads back.
                .Text           = (i+1).ToString()
                .TextAlign      = ContentAlignment.TopCenter
                ' All labels share one handler, and the sender tells which label was clicked.
                AddHandler        .Click, AddressOf ClickHandler
            End With
        Next
    End Sub


'=========================================================================================
'  * CLICK HANDLER
'=========================================================================================


    Sub ClickHandler(sender As Object, e As EventArgs)
        ' Toggles are refused while a command runs, because the worker reads and rewrites these
        ' colours.
        If Command <> "" Then Exit Sub

        Dim clickedLabel As Label = sender
        Dim i As Integer = val(clickedLabel.Text)

        ' ON and Used labels stay locked until a reset; only Unused and Armed toggle.
        If clickedLabel.BackColor = ColorON    then Exit Sub
        If clickedLabel.BackColor = ColorUsed  then Exit Sub
        If clickedLabel.BackColor = ColorArmed Then
            clickedLabel.BackColor = ColorUnused
            Label1.Text = "Rele " + i.ToString() + " disabled"
        Else
            clickedLabel.BackColor = ColorArmed
            Label1.Text = "Rele " + i.ToString() + " ready"
        End If
    End Sub

'=========================================================================================
'  * WORKER_THREAD
'=========================================================================================

    Sub StartThread()
        ' The thread runs at high priority to keep clock timing tight. As a background thread, it
        ' does not keep the process alive.
        WorkerThread            = New Thread (  AddressOf ExecuteThread  )
        WorkerThread.IsBackground = True
        WorkerThread.Priority   = ThreadPriority.Highest
        WorkerThread.Start()
    End Sub

    Sub StopThread()
        ' The worker loops forever, so it is aborted rather than signalled; Join then waits for it
        ' to end.
        WorkerThread.Abort()
        WorkerThread.Join()
    End Sub

    Sub ExecuteThread()
            Do
                ' Each branch clears Command only after its command has returned.
                Select case Command
                    Case "START":
                        ExecCommand_Start ()
                        Command = ""
                    Case "RESET":
                        ExecCommand_Reset ()
                        Command = ""
                    Case "SEQUENCE":
                        ExecCommand_Sequence ()
                        Command = ""
                    Case Else:
                        ' The idle wait lasts two watchdog halves, 200 ms by default, which gives
                        ' one watchdog pulse when the watchdog is enabled.
                        WaitWithWatchDog (2 * WatchDogPulsesMillisec)
                    End Select
                Threading.Thread.Sleep(1)
            Loop
    End Sub

    ''' <summary>
    ''' While enabled, this spends ms in whole pulses of 2*WatchDogPulsesMillisec, then sleeps the
    ''' rest. With 100 ms halves, 250 ms gives one high/low pulse and then 50 ms of plain sleep.
    ''' When disabled, it just sleeps ms.
    ''' </summary>
    Sub WaitWithWatchDog (ByVal ms As Integer)
        If WatchDogEnabled then
            While ms >= (2 * WatchDogPulsesMillisec)

                '=== Wathdog begin ========================================
                MemoryMappedFiles.WriteSlot (SlotStore, 1000)
                Threading.Thread.Sleep (WatchDogPulsesMillisec)

                MemoryMappedFiles.WriteSlot (SlotStore,    0)
                Threading.Thread.Sleep (WatchDogPulsesMillisec)
                '=== Wathdog end ==========================================

                ms = ms - 2 * WatchDogPulsesMillisec
            End While
        End If
        Threading.Thread.Sleep (ms)
    End Sub

    Sub DisableControls()
        ' The worker calls this, so it re-runs itself on the UI thread through Invoke and returns.
        If Form1.InvokeRequired Then Form1.Invoke (New MethodInvoker (AddressOf DisableControls)) : Exit Sub
        Button1.Enabled = False
        Button2.Enabled = False
        Button3.Enabled = False
        TrackBar1.Enabled = False
        TrackBar2.Enabled = False
    End Sub


    Sub EnableControls()
        If Form1.InvokeRequired Then Form1.Invoke (New MethodInvoker (AddressOf EnableControls)) : Exit Sub
        Button1.Enabled = True
        Button2.Enabled = True
        Button3.Enabled = True
        TrackBar1.Enabled = True
        TrackBar2.Enabled = True
    End Sub

    ''' <summary>
    ''' Clears every label to Unused and sends all zeros, which frees Used outputs to be armed
    ''' again.
    ''' </summary>
    Sub ExecCommand_Reset()
        DisableControls()
        SendEmptyDataString ()
        EnableControls()
        Form1.Invoke (New MethodInvoker (AddressOf Form1.Invalidate))
    End Sub


    ''' <summary>
    ''' Fires every armed output at once, holds them for about one second in DisableLastRele, then
    ''' sends all zeros.
    ''' </summary>
    Sub ExecCommand_Start()
        DisableControls()

        Dim       DataString  As String = ""

        '=== Collect data ========================================================
        Form1.Invoke (New MethodInvoker (Sub()
        ' This runs on the UI thread, and Invoke blocks until it finishes, so DataString is
        ' complete before SendDataString reads it. Labels left ON by the previous command become
        ' Used first.
        For j As Integer = 0 To NumRele - 1
            '=== Reset all ON =====================================================
            With LabelArray(j)
                If .BackColor = ColorON    then .BackColor = ColorUsed

                ' Character j stands for label j+1.
                If .BackColor = ColorArmed Then
                    DataString  = DataString  + "1"
                    .BackColor = ColorON
                Else
                    DataString  = DataString + "0"
                End If
            End With
        Next
        End Sub))

        SendDataString (DataString)
        DisableLastRele ()
        EnableControls()

        Form1.Invoke (New MethodInvoker (AddressOf Form1.Invalidate))
    End Sub


    ''' <summary>
    ''' Fires the armed outputs one at a time, in label order. The wait between them moves from
    ''' TrackBar1's setting to TrackBar2's.
    ''' </summary>
    Sub ExecCommand_Sequence()
        DisableControls()

        ' Counts armed labels after turning the previous ON labels to Used.
        Dim CountArmed     As Integer = 0
        Form1.Invoke (New MethodInvoker (Sub()
        For j As Integer = 0 To NumRele - 1
            '=== Reset all ON =====================================================
            With LabelArray(j)
                If .BackColor = ColorON    then .BackColor = ColorUsed

                If .BackColor = ColorArmed Then
                    CountArmed = CountArmed + 1
                End If
            End With
        Next
        End Sub))


        Dim DelayStart As Single = TrackBar1.Value
        Dim DelayStep  As Single = 0
        ' There are CountArmed-1 waits, so spreading the change over CountArmed-2 steps makes the
        ' first wait use TrackBar1 and the last use TrackBar2. For example, 6 armed with values 2
        ' and 8 gives a step of 1.5, speeds 2, 3.5, 5, 6.5 and 8, and waits of 10000, 3000, 1200,
        ' 600 and 100 ms. With two or fewer armed, the step stays 0.
        If CountArmed > 2 Then
            DelayStep  = ( TrackBar2.Value - TrackBar1.Value ) / CSng(CountArmed - 2)
        End If

        '=== Collect data ==============================================================
        Dim       DataString  As String
        For i As Integer = 1 To CountArmed

            DataString = ""
            ' Each pass marks the previous ON label Used and the first Armed label ON, then stops,
            ' so each send carries exactly one '1'.
            Form1.Invoke (New MethodInvoker (Sub()
            For j As Integer = 0 To NumRele - 1
                With LabelArray(j)
                    If  .BackColor  = ColorON    then .BackColor = ColorUsed

                    '=== Collect data ===============================================================
                    If .BackColor   = ColorArmed then
                        DataString  = DataString  + "1"
                        .BackColor = ColorON
                        Exit For
                    Else
                        DataString  = DataString + "0"
                    End If

                End With
            Next
            End Sub))

            ' The scan stopped early, so the string is padded with zeros to NumRele characters.
            DataString = DataString + StrDup (NumRele - DataString.Length, "0")
            SendDataString (DataString)

            ' There is no wait after the last output, because DisableLastRele adds its own
            ' one-second hold.
            If i < CountArmed then
                WaitWithWatchDog ( SpeedToDelay ( DelayStart ) )
                DelayStart = DelayStart + DelayStep
            End If
        Next

        DisableLastRele ()
        EnableControls()
        Form1.Invoke (New MethodInvoker (AddressOf Form1.Invalidate))
    End Sub

    ''' <summary>
    ''' Returns milliseconds. The thresholds use half steps because Sequence passes fractional
    ''' speeds; the sliders give only the integers 1 to 9. Any speed from 8.5 up, such as 9, means
    ''' no wait.
    ''' </summary>
    Function SpeedToDelay (ByVal speed As Single) As Integer
        Select Case speed
            Case < 1.5 :   SpeedToDelay = 20000
            Case < 2.0 :   SpeedToDelay = 15000
            Case < 2.5 :   SpeedToDelay = 10000
            Case < 3 :     SpeedToDelay =  8000
            Case < 3.5 :   SpeedToDelay =  5000
            Case < 4 :     SpeedToDelay =  3000
            Case < 4.5 :   SpeedToDelay =  2000
            Case < 5 :     SpeedToDelay =  1500
            Case < 5.5 :   SpeedToDelay =  1200
            Case < 6 :     SpeedToDelay =  1000
            Case < 6.5 :   SpeedToDelay =   800
            Case < 7 :     SpeedToDelay =   600
            Case < 7.5 :   SpeedToDelay =   400
            Case < 8 :     SpeedToDelay =   200
            Case < 8.5 :   SpeedToDelay =   100
            Case else  :   SpeedToDelay =     0
        End Select
    End Function

    ''' <summary>
    ''' Holds the current outputs for one second, with watchdog pulses if enabled, then marks ON
    ''' labels Used and sends all zeros.
    ''' </summary>
    Sub DisableLastRele ()
        WaitWithWatchDog (1000)

        Dim DataString As String = ""
        Form1.Invoke (New MethodInvoker (Sub()
        For j As Integer = 0 To NumRele - 1
            With LabelArray(j)
                If .BackColor   = ColorON    then .BackColor = ColorUsed
            End With
            DataString  = DataString  + "0"
        Next
        End Sub))

        SendDataString (DataString)
    End Sub


    ''' <summary>
    ''' Unlike DisableLastRele, this also returns Used and Armed labels to Unused.
    ''' </summary>
    Sub SendEmptyDataString()
        Dim       DataString  As String = ""

        '=== Reset all ========================================================
        Form1.Invoke (New MethodInvoker (Sub()
        For j As Integer = 0 To NumRele - 1
            With LabelArray(j)
                .BackColor = ColorUnused
            End With
            DataString  = DataString  + "0"
        Next
        End Sub))

        SendDataString ( DataString )
    End Sub


    Sub SendDataString ( ByVal DataString As String )
        ' Refresh repaints at once, so the displayed bits match before clocking starts.
        Form1.Invoke (New MethodInvoker (Sub()
        Label1.Text = "Data bits: " & DataString
        Form1.Refresh ()
        End Sub))

        ' Store stays low while the bits are clocked in.
        MemoryMappedFiles.WriteSlot (SlotStore, 0)

        ' Bits go from the last character to the first, so label 1's bit is clocked last.
        For k As Integer = DataString.Length -1 To 0 Step -1
            If DataString(k) = "0" then
                  MemoryMappedFiles.WriteSlot (SlotData, 0)
            Else: MemoryMappedFiles.WriteSlot (SlotData, 1000)
            End If
            ' Data is set before the clock rises, and each clock half lasts DelayMillisec.
            MemoryMappedFiles.WriteSlot (SlotClock, 0)
            Threading.Thread.Sleep (DelayMillisec)

            MemoryMappedFiles.WriteSlot (SlotClock, 1000)
            Threading.Thread.Sleep (DelayMillisec)
        Next

        ' Store goes high once, after all NumRele bits have been clocked; then data, clock and
        ' store all return to 0.
        MemoryMappedFiles.WriteSlot (SlotStore, 1000)
        Threading.Thread.Sleep (DelayMillisec)

        MemoryMappedFiles.WriteSlot (SlotData,   0)
        MemoryMappedFiles.WriteSlot (SlotClock,  0)
        MemoryMappedFiles.WriteSlot (SlotStore,  0)
    End Sub
End Module
