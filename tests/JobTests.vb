''' <summary>
''' One test a job of Form1, each in a fresh working folder with input it writes itself. A timer
''' closes every other form the program opens and keeps the text of each message box.
''' </summary>
Public Class JobTests
    Implements IDisposable

    Private Const Game As String = "F:\Grand Theft Auto IV\Grand Theft Auto IV\pc\"
    ''' <summary>
    ''' A random name under the temp path gives each test its own folder, which Dispose deletes with
    ''' everything in it.
    ''' </summary>
    Private ReadOnly folder As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
    Private ReadOnly form As Form1
    Private ReadOnly boxes As New List(Of String)
    ''' <summary>
    ''' This timer raises Tick on the UI thread every 100 ms. It can fire while a form opened by a
    ''' button click is showing, so closer_Tick closes that form and PerformClick can return.
    ''' </summary>
    Private WithEvents closer As New Timer With {.Interval = 100}

    Public Sub New()
        Directory.CreateDirectory(folder)
        ' Relative names such as temp_cars.wpl and test.rrr resolve against the current directory,
        ' so they land in the fresh folder.
        Directory.SetCurrentDirectory(folder)
        ' CarrecInOut.record is reached through the type rather than an instance, so records from
        ' an earlier test are cleared before Form1 is built.
        CarrecInOut.record.Clear()
        form = New Form1
        form.Show()
        closer.Start()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        closer.Dispose()
        form.Dispose()
        ' Windows will not delete the current directory, so the tests move out of the folder
        ' before deleting it.
        Directory.SetCurrentDirectory(Path.GetTempPath())
        Directory.Delete(folder, True)
    End Sub

    Private Sub closer_Tick(sender As Object, e As EventArgs) Handles closer.Tick
        ' ToList takes a snapshot because Close removes forms from OpenForms while the loop runs.
        ' Comparing with form leaves the test's own Form1 open.
        For Each other As Form In Application.OpenForms.Cast(Of Form).Where(Function(f) f IsNot form).ToList()
            Dim text = other.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
            ' A form with a private msgbox_text field adds that text. Any other form adds its Name
            ' and control count, which is how a second Form1 shows up as "Form1 13".
            boxes.Add(If(text Is Nothing, other.Name & " " & other.Controls.Count, text.GetValue(other)))
            other.Close()
        Next
    End Sub

    Private ReadOnly Property Lines As String()
        Get
            ' Splitting on both CRLF and LF and dropping empty entries means the tests index and
            ' count only non-blank lines.
            Return form.TextBox.Text.Split({vbCrLf, vbLf}, StringSplitOptions.RemoveEmptyEntries)
        End Get
    End Property

    ''' <summary>A placement file: header word 3, then instance i at 1.5 + i with hash 1000 + i,
    ''' Unknown1 -1 and Unknown3 0.25.</summary>
    Private Shared Function Placement(instances As Integer, cars As Integer) As Byte()
        ' The size is 68 header bytes, 48 per instance and 56 per car, so Placement(2, 1) is 68 +
        ' 96 + 56 = 220 bytes, all zero unless set below.
        Dim bytes(68 + 48 * instances + 56 * cars - 1) As Byte
        BitConverter.GetBytes(3).CopyTo(bytes, 0)
        BitConverter.GetBytes(instances).CopyTo(bytes, 4)
        ' Header words at offsets 8 and 12 stay zero, which gives the {3, 2, 0, 0, 1} that the
        ' write test expects.
        BitConverter.GetBytes(cars).CopyTo(bytes, 16)
        For i = 0 To instances - 1
            ' Instance i starts at 68 + 48 * i. For i = 1 the float 2.5 goes at 116 and the hash
            ' 1001 at 144.
            BitConverter.GetBytes(1.5F + i).CopyTo(bytes, 68 + 48 * i)
            BitConverter.GetBytes(1000 + i).CopyTo(bytes, 68 + 48 * i + 28)
            ' The tests expect this -1 to appear as 4294967295 in the text box.
            BitConverter.GetBytes(-1).CopyTo(bytes, 68 + 48 * i + 32)
            BitConverter.GetBytes(0.25F).CopyTo(bytes, 68 + 48 * i + 44)
        Next
        Return bytes
    End Function

    Private Sub LoadPlacement()
        ' Button4 reads this exact path under Game, so the file must be written before the click.
        File.WriteAllBytes(Game & "data\maps\exported\manhat11_stream7.wpl", Placement(2, 1))
        form.Button4.PerformClick()
    End Sub

    Private Sub ReadAudio(bytes As Byte(), from As Integer, upTo As Integer, button As Button)
        File.WriteAllBytes(Game & "audio\Config\T.DAT", bytes)
        form.search.Text = "T.DAT"
        ' The integers convert implicitly to the text the boxes hold.
        form.A.Text = from
        form.B.Text = upTo
        button.PerformClick()
    End Sub

    <Fact>
    Public Sub StartOpensForm1WithAllItsControls()
        ' Running the entry point builds another Form1. The timer records it as "Form1 13" and
        ' closes it, which lets Invoke return.
        GetType(Form1).Assembly.EntryPoint.Invoke(Nothing, Nothing)
        Assert.Equal({"Form1 13"}, boxes)
    End Sub

    <Fact>
    Public Sub SearchIdeListsEachInstance()
        LoadPlacement()
        Assert.Equal({"1", "68 : 56"}, boxes)
        Assert.Equal(2, form.inst.Count)
        Assert.Equal(26, Lines.Length)
        Assert.Equal({"1.5", "1000", "4294967295", "0.25", "##############", "2.5", "1001"}, {Lines(0), Lines(7), Lines(8), Lines(11), Lines(12), Lines(13), Lines(20)})
    End Sub

    <Fact>
    Public Sub SearchIdeWithoutFileShowsFileError()
        form.Button4.PerformClick()
        Assert.Equal({"file error"}, boxes)
        Assert.Empty(form.inst)
        Assert.Equal("", form.TextBox.Text)
    End Sub

    <Fact>
    Public Sub WriteBinaryFileWritesTheLoadedInstancesThenTheCars()
        LoadPlacement()
        form.Button5.PerformClick()
        Dim bytes = File.ReadAllBytes("temp_cars.wpl")
        ' The 96 instance bytes are copied from offset 68, and the float 1.0 sits right after them
        ' at 68 + 96 = 164.
        Assert.Equal(321, bytes.Length)
        Assert.Equal({3, 2, 0, 0, 1}, Enumerable.Range(0, 5).Select(Function(i) BitConverter.ToInt32(bytes, 4 * i)))
        Assert.Equal(Placement(2, 1).Skip(68).Take(96), bytes.Skip(68).Take(96))
        Assert.Equal(1.0F, BitConverter.ToSingle(bytes, 164))
        Assert.Equal("3", boxes.Last())
    End Sub

    <Fact>
    Public Sub WriteBinaryFileBeforeAnyLoadWritesNothing()
        form.Button5.PerformClick()
        Assert.False(File.Exists("temp_cars.wpl"))
    End Sub

    <Fact>
    Public Sub ReadBytesListsHeaderInstancesAndCars()
        File.WriteAllBytes("temp_cars.wpl", Placement(2, 1))
        form.Button1.PerformClick()
        Assert.Equal({"header @ : 0 : 3", "num inst@ : 0 : 2", "num garage @ : 0 : 0", "num parked cars @ : 0 : 1"}, Lines.Take(4))
        Assert.Equal(24, Lines.Count(Function(l) l.StartsWith("DATA @")))
        Assert.Contains("DATA @ : 0 : 2.5", Lines)
        Assert.Contains("DATA @ : 28 : 1001", Lines)
        Assert.Equal(14, Lines.Count(Function(l) l.StartsWith("CARS @")))
        Assert.Equal(3, Lines.Count(Function(l) l.StartsWith("$$$")))
    End Sub

    <Fact>
    Public Sub SaveRrrAppendsRecordsThatLoadRrrLists()
        form.Button7.PerformClick()
        form.Button7.PerformClick()
        Dim bytes = File.ReadAllBytes("test.rrr")
        Assert.Equal(65, bytes.Length)
        ' Overwriting offset 32 changes the second saved record, so the value Button6 lists second
        ' becomes 40000.
        BitConverter.GetBytes(40000).CopyTo(bytes, 32)
        File.WriteAllBytes("test.rrr", bytes)
        form.Button6.PerformClick()
        Assert.Equal({"15600", "##########", "40000", "##########"}, Lines)
        form.Button7.PerformClick()
        bytes = File.ReadAllBytes("test.rrr")
        ' A third save appends a record equal to the first one.
        Assert.Equal(bytes.Skip(64).Take(32), bytes.Take(32))
    End Sub

    <Fact>
    Public Sub OtherShowsEachFourBytesAsNumbers()
        ' The short 8192 plus two zero bytes reads as Int32 8192 at offset 0. The floats -2 and
        ' 1.5 sit at offsets 4 and 8.
        Dim bytes = BitConverter.GetBytes(CShort(8192)).Concat({0, 0}).Concat(BitConverter.GetBytes(-2.0F)).Concat(BitConverter.GetBytes(1.5F)).ToArray()
        ReadAudio(bytes, 0, 8, form.Button2)
        Assert.Equal({"########### AT BYTE 0", "I:  8192"}, Lines.Take(2))
        Assert.StartsWith("F:  0.50001", Lines(2))
        Assert.Equal({"########### AT BYTE 4", "I:  0", "F:  0", "F:  -2", "###########"}, Lines.Skip(5))
    End Sub

    <Fact>
    Public Sub ToZeroReadsFromFromToTheEnd()
        ' There are 18 zero bytes, and an end of 0 means read to the end of the file, so blocks
        ' start at 8, 12 and 16.
        ReadAudio(New Byte(17) {}, 8, 0, form.Button2)
        Assert.Equal({"########### AT BYTE 8", "########### AT BYTE 12", "########### AT BYTE 16"}, Lines.Where(Function(l) l.Contains("AT BYTE")))
    End Sub

    <Fact>
    Public Sub CharsListsRunsOfThreeOrMoreInTheRange()
        ' With the range 4 to 24, ENGINE_01 (bytes 4–12) and Z9_ (20–22) are listed. QRS at 0 and
        ' WXY at 24 fall outside the range, and AB is shorter than three characters.
        ReadAudio(Text.Encoding.ASCII.GetBytes("QRS" & vbNullChar & "ENGINE_01" & New String(vbNullChar, 3) & "AB" & vbNullChar & vbNullChar & "Z9_" & vbNullChar & "WXY" & vbNullChar), 4, 24, form.Button3)
        Assert.Equal({"ENGINE_01 #### at byte : 4", "Z9_ #### at byte : 20"}, Lines)
        ReadAudio(Text.Encoding.ASCII.GetBytes("WXY"), 0, 0, form.Button3)
        Assert.Equal({"WXY #### at byte : 0"}, Lines)
    End Sub

    <Fact>
    Public Sub FilterListsEachNameOnceFromAllIdeFiles()
        Dim props = Game.ToLower() & "data\maps\props\"
        ' The sub folder checks that the search descends into subfolders.
        Directory.CreateDirectory(Path.Combine(props, "sub"))
        File.WriteAllLines(Path.Combine(props, "a.ide"), {"lamp01, lamp, 100", "bench01, bench, 100"})
        File.WriteAllLines(Path.Combine(props, "sub", "b.ide"), {"lamp01, lamp, 50", "lamp02, lamp, 30"})
        form.filter("")
        Assert.Equal("", form.TextBox.Text)
        form.filter("lamp")
        ' lamp01 appears in both files but is listed once, and bench01 does not match the filter.
        Assert.Equal({"lamp01,", "lamp02,"}, Lines.OrderBy(Function(l) l))
    End Sub
End Class
