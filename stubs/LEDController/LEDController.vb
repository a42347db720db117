' Stand-in for the LED sign controller board: a device, not rebuilt. It opens a pseudo-terminal,
' links its slave at the path it is given (e.g. /dev/ttyACM0), reads the commands that frmMain
' sends (ASCII text, each ending with ")"), prints each one, keeps what they set and replies as
' the board does. Display() prints the picture that SetLCode() built, '#' lit and '.' dark.
' Whoever starts it (start.sh, the tests) removes the link once it has stopped.
Imports System.Runtime.InteropServices

Module LEDController
    <DllImport("libc", SetLastError:=True)> Private Function posix_openpt(ByVal flags As Integer) As Integer
    End Function
    <DllImport("libc")> Private Function grantpt(ByVal fd As Integer) As Integer
    End Function
    <DllImport("libc")> Private Function unlockpt(ByVal fd As Integer) As Integer
    End Function
    <DllImport("libc")> Private Function ptsname(ByVal fd As Integer) As IntPtr
    End Function
    <DllImport("libc", EntryPoint:="open")> Private Function open_(ByVal path As String, ByVal flags As Integer) As Integer
    End Function
    <DllImport("libc", EntryPoint:="read")> Private Function read_(ByVal fd As Integer, ByVal buf As Byte(), ByVal count As IntPtr) As IntPtr
    End Function
    <DllImport("libc", EntryPoint:="write")> Private Function write_(ByVal fd As Integer, ByVal buf As Byte(), ByVal count As IntPtr) As IntPtr
    End Function
    <DllImport("libc")> Private Function symlink(ByVal target As String, ByVal link As String) As Integer
    End Function

    Const O_RDWR As Integer = 2, O_NOCTTY As Integer = &H100

    Dim LEDCnt As Integer = 4
    Dim Bright As Integer = 8
    Dim Scroll As Boolean = False
    Dim ScrlSpeed, Delay, Interval, Cnt As Integer
    Dim Blocks As New List(Of Integer())
    Dim DisplayStart As Date = Date.MinValue

    Function Main(ByVal args As String()) As Integer
        If args.Length <> 1 Then
            Console.Error.WriteLine("usage: mono LEDController.exe LINK-PATH (e.g. /dev/ttyACM0)")
            Return 2
        End If
        Dim master As Integer = posix_openpt(O_RDWR Or O_NOCTTY)
        If master < 0 OrElse grantpt(master) <> 0 OrElse unlockpt(master) <> 0 Then
            Console.Error.WriteLine("no pseudo-terminal")
            Return 1
        End If
        Dim slaveName As String = Marshal.PtrToStringAnsi(ptsname(master))
        ' The slave stays open here, so the master keeps working while frmMain closes its port.
        Dim slave As Integer = open_(slaveName, O_RDWR Or O_NOCTTY)
        If slave < 0 OrElse symlink(slaveName, args(0)) <> 0 Then
            Console.Error.WriteLine("cannot link " & slaveName & " at " & args(0))
            Return 1
        End If
        Console.WriteLine("LED controller stand-in on " & args(0) & " -> " & slaveName)

        Dim buf(1023) As Byte
        Dim cmd As New Text.StringBuilder
        Do
            Dim n As Integer = read_(master, buf, New IntPtr(buf.Length)).ToInt32()
            If n <= 0 Then Return 0
            For i As Integer = 0 To n - 1
                cmd.Append(Chr(buf(i)))
                If buf(i) = Asc(")") Then
                    Console.WriteLine(cmd.ToString())
                    Dim reply As Byte() = Text.Encoding.ASCII.GetBytes(Answer(cmd.ToString()))
                    write_(master, reply, New IntPtr(reply.Length))
                    cmd.Clear()
                End If
            Next i
        Loop
    End Function

    ''' <summary>
    ''' Carries out one command, e.g. "SetBright(08)", and returns the board's reply.
    ''' </summary>
    Function Answer(ByVal cmd As String) As String
        Dim open As Integer = cmd.IndexOf("(")
        If open < 0 Then Return "NG:" & cmd
        Dim name As String = cmd.Substring(0, open)
        Dim fields As String() = cmd.Substring(open + 1, cmd.Length - open - 2).Split(","c)
        Dim value As Integer
        Select Case name
            Case "Who"
                Return "OK:LEDSign"
            Case "Clear"
                Blocks.Clear()
                DisplayStart = Date.MinValue
            Case "SetLEDCnt"
                If Not Integer.TryParse(fields(0), value) OrElse value < 2 OrElse value > 32 Then Return "NG:" & name
                LEDCnt = value
            Case "SetBright"
                If Not Integer.TryParse(fields(0), value) OrElse value < 1 OrElse value > 15 Then Return "NG:" & name
                Bright = value
            Case "SetScroll"
                If fields.Length <> 5 Then Return "NG:" & name
                Scroll = (fields(0).Trim() = "ON")
                ScrlSpeed = CInt(fields(1)) : Delay = CInt(fields(2)) : Interval = CInt(fields(3)) : Cnt = CInt(fields(4))
            Case "SetLCode"
                If fields.Length <> 16 Then Return "NG:" & name
                Blocks.Add(Array.ConvertAll(fields, Function(f) CInt(f)))
            Case "Display"
                ' Each block holds 16 rows of 16 columns, leftmost column as the top bit.
                For row As Integer = 0 To 16 - 1
                    Dim line As New Text.StringBuilder
                    For Each block As Integer() In Blocks
                        For bit As Integer = 15 To 0 Step -1
                            line.Append(If((block(row) >> bit And 1) = 1, "#"c, "."c))
                        Next bit
                    Next block
                    Console.WriteLine(line.ToString())
                Next row
                DisplayStart = Date.Now
            Case "ReadStatus"
                Return If(IsScrolling(), "Busy", "Idle")
            Case Else
                Return "NG:" & name
        End Select
        Return "OK"
    End Function

    ''' <summary>
    ''' True while the scroll that Display() started would still run: each pass is delay + picture
    ''' columns + LED count x 16 + interval steps of ScrlSpeed / 10 ms, repeated Cnt times, and a
    ''' Cnt of -1 runs until Clear().
    ''' </summary>
    Function IsScrolling() As Boolean
        If Not Scroll OrElse DisplayStart = Date.MinValue Then Return False
        If Cnt < 0 Then Return True
        Dim steps As Integer = Delay + Blocks.Count * 16 + LEDCnt * 16 + Interval
        Return (Date.Now - DisplayStart).TotalMilliseconds < steps * ScrlSpeed / 10 * Cnt
    End Function
End Module
