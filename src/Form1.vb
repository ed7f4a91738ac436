' Reads, dumps and writes binary placement files made of a 68-byte header, 48-byte instance
' records and 56-byte parked-car records, and offers text tools on fixed data folders. loadTest
' parses a file into the shared pt header and the inst collection. WriteBinaryWPL later writes
' that same state to temp_cars.wpl in the working folder, so a load must come first for the counts
' and records to agree. Button1_Click re-reads temp_cars.wpl and prints every 4-byte field by
' offset, which lets the written layout be checked. readDat scans a chosen file for numbers or
' uppercase names, filter lists names from .ide files, and two buttons drive CarrecInOut's record
' list.
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Text


Public Class Form1

    Private Sub TextBox_DoubleClick(sender As System.Object, e As System.EventArgs) Handles TextBox.DoubleClick

    End Sub

    Private Sub TextBox_TextChanged(sender As System.Object, e As System.EventArgs) Handles TextBox.TextChanged
    End Sub

    ''' <summary>
    ''' Byte position of the four-byte sep slice in Button1_Click; the Subtract key and
    ''' Button2_Click lower it, and Button3_Click raises it. Its range is not checked: below zero,
    ''' or within three bytes of the file end, the array reads there throw IndexOutOfRangeException.
    ''' </summary>
    Dim offset As Integer = 0

    ''' <summary>
    ''' Holds the header from the last loadTest. WriteBinaryWPL writes it back with its counts.
    ''' </summary>
    Public pt As ptrx


    ''' <summary>
    ''' Instance records from the last loadTest, in file order. WriteBinaryWPL reads them by index
    ''' from 0 to pt.instCount - 1, so it needs at least that many entries.
    ''' </summary>
    Public inst As New System.Collections.ObjectModel.Collection(Of Instance)


    Private Sub Form1_DoubleClick(sender As Object, e As System.EventArgs) Handles Me.DoubleClick

    End Sub

    ''' <summary>
    ''' Only Subtract has an effect, moving offset back one byte; Add leaves it unchanged.
    ''' </summary>
    Private Sub Form1_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown

        Select Case e.KeyCode
            Case Keys.Add

            Case Keys.Subtract
                offset -= 1
        End Select

    End Sub

    Private Sub Form1_Load(sender As Object, e As System.EventArgs) Handles Me.Load

    End Sub

    Private DATA As Byte() = New Byte() {}
    Private mdata As Byte()
    ''' <summary>
    ''' Parses the file named by fl into pt and inst, appending a text dump of each record to
    ''' TextBox. The header is 68 bytes: Int32 fields at 0, 4, 8, 12 and 16, with the one at 8 read
    ''' and dropped, then 48 bytes skipped. Records are read until the stream reaches 68 + 48 *
    ''' instCount; with instCount 3 that is byte 212, so three records are read and any car data
    ''' after them is left unread.
    ''' </summary>
    Sub loadTest(fl As String)
        ' Cleared first so a reload never mixes records from two files; a missing file then leaves
        ' inst empty, which WriteBinaryWPL treats as nothing to write.
        inst.Clear()

        If Not File.Exists(fl) Then
            MsgBox("file error")
            Exit Sub
        End If
        Using fs As FileStream = File.Open(fl, FileMode.Open)
            Using br As New BinaryReader(fs)

                pt.header = br.ReadInt32
                pt.instCount = br.ReadInt32()
                ' Bytes 8 to 11 are skipped here, so pt.unused1 keeps whatever value it held
                ' before.
                Dim unused1 As Byte() = br.ReadBytes(4)
                pt.garageCount = br.ReadInt32

                pt.ParkedCars = br.ReadInt32()

                ' Bytes 20 to 67 are passed over unparsed, which puts the stream at 68, the first
                ' instance record.
                Dim cull As Byte() = br.ReadBytes(48)

                MsgBox(pt.ParkedCars)
                ' Shows the current position, 68 here, beside the file length minus the header and
                ' instance records, that is the number of bytes that follow the instances.
                MsgBox(br.BaseStream.Position & " : " & (fs.Length - (68 + (48 * pt.instCount))))


                ' The bound is an absolute stream position, not a record count. A file that ends
                ' before it makes the next BinaryReader read throw EndOfStreamException, leaving
                ' inst holding the records read so far.
                While (br.BaseStream.Position < 68 + (48 * pt.instCount))
                    ' Fields are read in the order and widths of the Instance structure: seven
                    ' Singles at bytes 0 to 27, then Hash, Unknown1, LOD_Index and Unknown2 as
                    ' 4-byte integers and Unknown3 as a Single.
                    Dim template As Instance = New Instance
                    template.PositionX = br.ReadSingle
                    template.PositionY = br.ReadSingle()
                    template.PositionZ = br.ReadSingle
                    template.RotationX = br.ReadSingle
                    template.RotationY = br.ReadSingle
                    template.RotationZ = br.ReadSingle
                    template.RotationW = br.ReadSingle
                    template.Hash = br.ReadInt32
                    template.Unknown1 = br.ReadUInt32
                    template.LOD_Index = br.ReadInt32
                    template.Unknown2 = br.ReadUInt32
                    template.Unknown3 = br.ReadSingle
                    inst.Add(template)
                    ' Each record adds thirteen lines to TextBox, its twelve values and a
                    ' separator.
                    TextBox.AppendText(template.PositionX & vbNewLine)
                    TextBox.AppendText(template.PositionY & vbNewLine)
                    TextBox.AppendText(template.PositionZ & vbNewLine)
                    TextBox.AppendText(template.RotationX & vbNewLine)
                    TextBox.AppendText(template.RotationY & vbNewLine)
                    TextBox.AppendText(template.RotationZ & vbNewLine)
                    TextBox.AppendText(template.RotationW & vbNewLine)
                    TextBox.AppendText(template.Hash & vbNewLine)
                    TextBox.AppendText(template.Unknown1 & vbNewLine)
                    TextBox.AppendText(template.LOD_Index & vbNewLine)
                    TextBox.AppendText(template.Unknown2 & vbNewLine)
                    TextBox.AppendText(template.Unknown3 & vbNewLine)
                    TextBox.AppendText("##############" & vbNewLine)

                End While
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Appends to TextBox the first space-separated word of every line that contains text, in any
    ''' .ide file under the fixed folder and its subfolders. The match is ordinal and
    ''' case-sensitive, and an empty text returns before any folder is read.
    ''' </summary>
    Public Sub filter(text As String)
        If text.Length = 0 Then
            Exit Sub
        End If
        Dim ideList As String() = System.IO.Directory.GetFiles("f:\grand theft auto iv\grand theft auto iv\pc\data\maps\props\", "*.ide", System.IO.SearchOption.AllDirectories)
        For Each item As String In ideList

            Dim lines As String() = System.IO.File.ReadAllLines(item)

            For Each line As String In lines
                If line.Contains(text) Then
                    ' Splitting on single spaces keeps the word before the first space, so a line
                    ' that starts with a space yields an empty word.
                    Dim txt As String() = line.Split(New Char() {" "c})
                    If txt.Length > 0 Then
                        ' A name that is already a line of the output is not added again.
                        If Not (Me.TextBox.Lines.Contains(txt(0))) Then
                            Me.TextBox.AppendText(txt(0) & vbNewLine)


                        End If
                    End If
                End If
            Next
        Next
    End Sub


    ''' <summary>
    ''' ptrx is a structure, so callers receive a copy, and changing it does not change pt.
    ''' </summary>
    Public Function getData() As ptrx
        Return pt
    End Function

    ''' <summary>
    ''' Dumps part of the file named by search.Text in the fixed audio config folder, from byte
    ''' A.Text up to byte B.Text, where a stop of 0 means the file end. onlyChars selects a scan for
    ''' names; otherwise each step prints the Int16 at start plus either Single, Byte and Char, or a
    ''' scaled Int16 and Single when onlyInts is True. Non-numeric text in A or B makes
    ''' Convert.ToInt32 throw FormatException.
    ''' </summary>
    Sub readDat(onlyChars As Boolean, onlyInts As Boolean)
        Dim bytes As Byte() = File.ReadAllBytes("F:\Grand Theft Auto IV\Grand Theft Auto IV\pc\audio\Config\" & search.Text)
        Dim text As String
        Dim start As Integer = Convert.ToInt32(A.Text)
        Dim estop As Integer = Convert.ToInt32(B.Text)

        If estop = 0 Then
            estop = bytes.Length

        End If

        ' In numeric mode start always advances by 4, so a start of 6 reads values at 6, 10, 14
        ' and so on.
        While (start < estop)
            If Not onlyChars Then

                Dim stepSize As Integer = 4
                Dim stamp(3) As Short


                ' Only two bytes are copied, so on a little-endian machine stamp(0) is the Int16
                ' at start; at the last byte of the file only one byte is copied and the high byte
                ' stays zero.
                Buffer.BlockCopy(bytes, start, stamp, 0, Math.Min(2, bytes.Length - start))
                TextBox.AppendText("########### AT BYTE " & start & vbNewLine)
                TextBox.AppendText("I:  " & CInt(Convert.ToInt16(stamp(0))) & vbNewLine)


                If Not onlyInts Then

                    Dim stamp2(3) As Single
                    Buffer.BlockCopy(bytes, start, stamp2, 0, Math.Min(4, bytes.Length - start))


                    Dim stampByte(3) As Byte
                    Buffer.BlockCopy(bytes, start, stampByte, 0, 1)

                    Dim stampChar(3) As Char
                    ' One byte copied into a Char array sets only the low byte of the first Char,
                    ' so on a little-endian machine C shows the character whose code equals that
                    ' byte.
                    Buffer.BlockCopy(bytes, start, stampChar, 0, 1)


                    TextBox.AppendText("F:  " & Convert.ToSingle(stamp2(0)) & vbNewLine)
                    TextBox.AppendText("B:  " & Convert.ToByte(stampByte(0)) & vbNewLine)
                    TextBox.AppendText("C:  " & Convert.ToString(stampChar(0)) & vbNewLine)

                Else
                    ' The Int16 is divided by 16383.5, so 8192 prints as about 0.5.
                    TextBox.AppendText("F:  " & Convert.ToInt16(stamp(0)) / 16383.5 & vbNewLine)
                    Dim stamp2(3) As Single
                    ' Within the last three bytes of the file only the bytes left are copied, and
                    ' the rest stay zero.
                    Buffer.BlockCopy(bytes, start, stamp2, 0, Math.Min(4, bytes.Length - start))

                    TextBox.AppendText("F:  " & Convert.ToSingle(stamp2(0)) & vbNewLine)
                    stepSize = 2
                End If


                TextBox.AppendText("###########" & vbNewLine)
                start += 4

            Else
                ' Name scan: a run must start with A to Z and may continue with A to Z, 0 to 9 or
                ' underscore for up to 83 more bytes. word holds the last matching x and is how
                ' far start moves, so a byte that starts no run advances start by 1.
                Dim word As Integer = 1
                Dim stampChar(3) As Char
                Dim stampByte(3) As Byte
                Buffer.BlockCopy(bytes, start, stampByte, 0, 1)
                stampChar(0) = Convert.ToChar(stampByte(0))
                Dim isAsword As Boolean = False
                Dim result As String = Convert.ToString(stampChar(0))
                ' Convert.ToChar maps a byte to the char with the same code, so only ASCII
                ' uppercase letters begin a run.
                If Asc(result) >= Asc("A") And Asc(result) <= Asc("Z") Then
                    text = Convert.ToString(stampChar(0))
                    isAsword = True
                    For x As Integer = 1 To 83 Step 1
                        Dim stampByte2(3) As Byte
                        ' Past the end of the file the byte stays zero, which ends the run.
                        If start + x < bytes.Length Then Buffer.BlockCopy(bytes, start + x, stampByte2, 0, 1)
                        stampChar(0) = Convert.ToChar(stampByte2(0))
                        result = Convert.ToString(stampChar(0))
                        If (Asc(result) >= Asc("A") And Asc(result) <= Asc("Z")) Or
                            (Asc(result) >= Asc("0") And Asc(result) <= Asc("9")) Or (Asc(result) = Asc("_")) Then


                            text += Convert.ToString(stampChar(0))
                            word = x


                        Else
                            ' A run that breaks at x = 3 or later has at least three characters
                            ' and is kept; shorter ones are dropped. For bytes A, B, 1, - the run
                            ' breaks at x = 3, AB1 is printed and start moves by word = 2; for A,
                            ' B, - it breaks at x = 2, nothing prints and start moves by 1.
                            If x >= 3 Then
                                Exit For
                            Else
                                text = ""
                                isAsword = False
                                Exit For
                            End If

                        End If
                    Next
                    TextBox.AppendText(text)
                End If
                ' A run that fills all 83 following bytes leaves the loop without a break and is
                ' printed with 84 characters.
                If isAsword Then


                    TextBox.AppendText(" #### at byte : " & start & vbNewLine)

                End If
                ' Because word is one less than the run length, start lands on the last character
                ' of a kept run, which is scanned again as a possible start.
                start += word
            End If
        End While

    End Sub

    Private Function UnicodeBytesToString(bytes As Byte()) As String
        Return System.Text.Encoding.Unicode.GetString(bytes)
    End Function

    ''' <summary>
    ''' Re-reads temp_cars.wpl from the working folder, the file WriteBinaryWPL writes, and prints
    ''' its header counts, then each 4-byte field of every instance and car record with its offset
    ''' inside the record. Fields at offsets below 28 print as Single and the rest as Int32.
    ''' </summary>
    Private Sub Button1_Click(sender As System.Object, e As System.EventArgs) Handles Button1.Click

        Dim bytes As Byte() = File.ReadAllBytes("temp_cars.wpl")
        Dim sep As Byte()

        Dim RES As String

        Dim m_Header(3) As Integer
        ' pos is the start of the current record and ofs the offset within it; the header lines
        ' print ofs while it is still 0.
        Dim pos As Integer = 68
        Dim ofs As Integer = 0

        Buffer.BlockCopy(bytes, 0, m_Header, 0, 4)
        TextBox.AppendText("header @ : " & ofs & " : " & m_Header(0) & vbNewLine)

        Dim numinst(3) As Integer
        Buffer.BlockCopy(bytes, 4, numinst, 0, 4)
        TextBox.AppendText("num inst@ : " & ofs & " : " & numinst(0) & vbNewLine)


        Dim numgarage(3) As Integer
        Buffer.BlockCopy(bytes, 12, numgarage, 0, 4)
        TextBox.AppendText("num garage @ : " & ofs & " : " & numgarage(0) & vbNewLine)

        Dim numcar(3) As Integer
        Buffer.BlockCopy(bytes, 16, numcar, 0, 4)
        TextBox.AppendText("num parked cars @ : " & ofs & " : " & numcar(0) & vbNewLine)

        Dim cull(48) As Byte
        Buffer.BlockCopy(bytes, 20, cull, 0, 48)
        ' With numinst 2, records start at 68 and 116 and the loop stops at 164, where the car
        ' records begin.
        While (pos < 68 + (48 * numinst(0)))
            Console.Write(ofs)
            While (ofs < 48)
                If ofs >= 28 Then
                    Dim DATA(3) As Integer
                    Buffer.BlockCopy(bytes, ofs + pos, DATA, 0, 4)
                    TextBox.AppendText("DATA @ : " & ofs & " : " & DATA(0) & vbNewLine)
                Else
                    Dim DATAF(3) As Single
                    Buffer.BlockCopy(bytes, ofs + pos, DATAF, 0, 4)
                    TextBox.AppendText("DATA @ : " & ofs & " : " & DATAF(0) & vbNewLine)
                End If

                ofs += 4
            End While
            TextBox.AppendText("$$$$$$$$$$$$$$$$$$$$$$" & vbNewLine)
            ofs = 0
            pos += 48
        End While
        ofs = 0

        pos = 68 + (48 * numinst(0))
        ' Car records are 56 bytes each; with numinst 2 and numcar 1 this prints bytes 164 to 219.
        While (pos < 68 + (48 * numinst(0)) + (56 * numcar(0)))
            Console.Write(ofs)
            While (ofs < 56)


                If ofs >= 28 Then
                    Dim DATA(3) As Integer
                    Buffer.BlockCopy(bytes, ofs + pos, DATA, 0, 4)
                    TextBox.AppendText("CARS @ : " & ofs & " : " & DATA(0) & vbNewLine)
                Else
                    Dim DATAF(3) As Single
                    Buffer.BlockCopy(bytes, ofs + pos, DATAF, 0, 4)
                    TextBox.AppendText("CARS @ : " & ofs & " : " & DATAF(0) & vbNewLine)

                End If

                ofs += 4
            End While
            TextBox.AppendText("$$$$$$$$$$$$$$$$$$$$$$" & vbNewLine)
            ofs = 0
            pos += 56
        End While

        sep = New Byte() {bytes(offset), bytes(offset + 1), bytes(offset + 2), bytes(offset + 3)}
        RES = UnicodeBytesToString(bytes)

    End Sub

    Private Sub Button2_Click(sender As System.Object, e As System.EventArgs)
        offset -= 1
    End Sub

    Private Sub Button3_Click(sender As System.Object, e As System.EventArgs)
        offset += 1
    End Sub
    Dim instanceTest As Instance
    Private Sub Button4_Click(sender As System.Object, e As System.EventArgs) Handles Button4.Click
        inst.Clear()

        Me.loadTest("F:\Grand Theft Auto IV\Grand Theft Auto IV\pc\data\maps\exported\manhat11_stream7.wpl")
    End Sub
    Private Sub Button5_Click(sender As System.Object, e As System.EventArgs) Handles Button5.Click
        WriteBinaryWPL()
    End Sub
    Public cars As ParkedCars

    ''' <summary>
    ''' Writes pt and inst to temp_cars.wpl in the working folder, with every parked car written as
    ''' one fixed placeholder record. The whole file is built in outBytes first and written in one
    ''' pass, and then the first Int32 of the buffer is shown.
    ''' </summary>
    Sub WriteBinaryWPL()


        ' With no loaded instances nothing is written, so the button does nothing before a
        ' successful loadTest.
        If inst.Count = 0 Then
            Exit Sub
        End If

        Dim count As Int32

        ' Sizes come from the structures: ptrx is sixteen Int32 (64 bytes), Instance is 48 and
        ' ParkedCars is 56. With 2 instances and 1 car this gives 64 + 144 + 112 + 1 = 321 bytes.
        Dim fileSize As Integer = Marshal.SizeOf(pt) + (Marshal.SizeOf(instanceTest) * (pt.instCount + 1)) + (Marshal.SizeOf(cars) * (pt.ParkedCars + 1)) + 1
        Dim outBytes(fileSize - 1) As Byte

        ' Only the first five header fields are written, at bytes 0 to 19, in the order loadTest
        ' read them.
        Buffer.BlockCopy(New Int32() {pt.header}, 0, outBytes, 0, 4)
        Buffer.BlockCopy(New Int32() {pt.instCount}, 0, outBytes, 4, 4)
        Buffer.BlockCopy(New Int32() {pt.unused1}, 0, outBytes, 8, 4)
        Buffer.BlockCopy(New Int32() {pt.garageCount}, 0, outBytes, 12, 4)
        Buffer.BlockCopy(New Int32() {pt.ParkedCars}, 0, outBytes, 16, 4)

        ' x runs from 4 to 44, so this zeroes bytes 20 to 63; bytes 64 to 67 are never written and
        ' keep the array's initial zero, so instances start at 68 as loadTest expects.
        For x As Int32 = 4 To 47 Step 4
            Buffer.BlockCopy(New Int32() {0}, 0, outBytes, 16 + x, 4)
        Next

        ' Each instance is written at 68 + 48 * count with the field offsets Button1_Click prints;
        ' count 1 starts at byte 116.
        For count = 0 To pt.instCount - 1 Step 1
            Dim t As Instance = inst(count)


            Buffer.BlockCopy(New Single() {t.PositionX}, 0, outBytes, 68 + (48 * count), 4)
            Buffer.BlockCopy(New Single() {t.PositionY}, 0, outBytes, 68 + (48 * count) + 4, 4)
            Buffer.BlockCopy(New Single() {t.PositionZ}, 0, outBytes, 68 + (48 * count) + 8, 4)


            Buffer.BlockCopy(New Single() {t.RotationX}, 0, outBytes, 68 + (48 * count) + 12, 4)
            Buffer.BlockCopy(New Single() {t.RotationY}, 0, outBytes, 68 + (48 * count) + 16, 4)
            Buffer.BlockCopy(New Single() {t.RotationZ}, 0, outBytes, 68 + (48 * count) + 20, 4)
            Buffer.BlockCopy(New Single() {t.RotationW}, 0, outBytes, 68 + (48 * count) + 24, 4)

            Buffer.BlockCopy(New Int32() {t.Hash}, 0, outBytes, 68 + (48 * count) + 28, 4)
            Buffer.BlockCopy(New UInt32() {t.Unknown1}, 0, outBytes, 68 + (48 * count) + 32, 4)
            Buffer.BlockCopy(New Int32() {t.LOD_Index}, 0, outBytes, 68 + (48 * count) + 36, 4)
            Buffer.BlockCopy(New UInt32() {t.Unknown2}, 0, outBytes, 68 + (48 * count) + 40, 4)
            Buffer.BlockCopy(New Single() {t.Unknown3}, 0, outBytes, 68 + (48 * count) + 44, 4)


        Next
        ' Every car record gets these same values; no car data is taken from the loaded file.
        Dim placeholder As ParkedCars = New ParkedCars()
        placeholder.Hash = 0
        placeholder.PositionX = 1.0F
        placeholder.PositionY = 1.0F
        placeholder.PositionZ = 1.0F
        placeholder.RotationX = 1.0F
        placeholder.RotationY = 1.0F
        placeholder.RotationZ = 1.0F
        placeholder.Unknown1 = 1
        placeholder.Unknown2 = 1
        placeholder.Unknown3 = 1
        placeholder.Unknown4 = 1
        placeholder.Unknown5 = 1
        placeholder.Unknown6 = 1
        placeholder.Unknown7 = 1


        For count = 0 To pt.ParkedCars - 1 Step 1
            ' Car records follow the last instance directly. With instCount 2 the first car is at
            ' byte 164.
            Buffer.BlockCopy(New Single() {placeholder.PositionX}, 0, outBytes, 68 + (Marshal.SizeOf(instanceTest) * pt.instCount) + (56 * count), 4)
            Buffer.BlockCopy(New Single() {placeholder.PositionY}, 0, outBytes, 68 + (Marshal.SizeOf(instanceTest) * pt.instCount) + (56 * count) + 4, 4)
            Buffer.BlockCopy(New Single() {placeholder.PositionZ}, 0, outBytes, 68 + (Marshal.SizeOf(instanceTest) * pt.instCount) + (56 * count) + 8, 4)

            Buffer.BlockCopy(New Single() {placeholder.RotationX}, 0, outBytes, 68 + (Marshal.SizeOf(instanceTest) * pt.instCount) + (56 * count) + 12, 4)
            Buffer.BlockCopy(New Single() {placeholder.RotationY}, 0, outBytes, 68 + (Marshal.SizeOf(instanceTest) * pt.instCount) + (56 * count) + 16, 4)
            Buffer.BlockCopy(New Single() {placeholder.RotationZ}, 0, outBytes, 68 + (Marshal.SizeOf(instanceTest) * pt.instCount) + (56 * count) + 20, 4)

            Buffer.BlockCopy(New Int32() {placeholder.Hash}, 0, outBytes, 68 + (Marshal.SizeOf(instanceTest) * pt.instCount) + (56 * count) + 24, 4)
            Buffer.BlockCopy(New Int32() {placeholder.Unknown1}, 0, outBytes, 68 + (Marshal.SizeOf(instanceTest) * pt.instCount) + (56 * count) + 28, 4)
            Buffer.BlockCopy(New Int32() {placeholder.Unknown2}, 0, outBytes, 68 + (Marshal.SizeOf(instanceTest) * pt.instCount) + (56 * count) + 32, 4)
            Buffer.BlockCopy(New Int32() {placeholder.Unknown3}, 0, outBytes, 68 + (Marshal.SizeOf(instanceTest) * pt.instCount) + (56 * count) + 36, 4)
            Buffer.BlockCopy(New Int32() {placeholder.Unknown4}, 0, outBytes, 68 + (Marshal.SizeOf(instanceTest) * pt.instCount) + (56 * count) + 40, 4)
            Buffer.BlockCopy(New Int32() {placeholder.Unknown5}, 0, outBytes, 68 + (Marshal.SizeOf(instanceTest) * pt.instCount) + (56 * count) + 44, 4)
            Buffer.BlockCopy(New Int32() {placeholder.Unknown6}, 0, outBytes, 68 + (Marshal.SizeOf(instanceTest) * pt.instCount) + (56 * count) + 48, 4)
            Buffer.BlockCopy(New Int32() {placeholder.Unknown7}, 0, outBytes, 68 + (Marshal.SizeOf(instanceTest) * pt.instCount) + (56 * count) + 52, 4)

        Next

        ' Bytes go out one Write(Byte) call at a time, and FileMode.Create truncates any existing
        ' file.
        Using w As New BinaryWriter(File.Open("temp_cars.wpl", FileMode.Create))
            For Each element As Byte In outBytes

                w.Write(element)
            Next
        End Using


        Dim testTemp(3) As Int32
        Buffer.BlockCopy(outBytes, 0, testTemp, 0, 4)
        ' Shows the header value just written, read back from the buffer.
        MsgBox(testTemp(0))
    End Sub

    ''' <summary>
    ''' Calls CarrecInOut.loadRRR and then prints the Time of each entry in CarrecInOut.record.
    ''' </summary>
    Private Sub Button6_Click(sender As System.Object, e As System.EventArgs) Handles Button6.Click
        CarrecInOut.loadRRR()
        For Each rec As CarrecInOut.CarRec In CarrecInOut.record
            TextBox.AppendText(rec.Time & vbNewLine)
            TextBox.AppendText("##########" & vbNewLine)
        Next
    End Sub

    ''' <summary>
    ''' Appends one record built from fixed values to CarrecInOut.record and calls writeRRR, so each
    ''' click adds another such record to whatever the list already holds.
    ''' </summary>
    Private Sub Button7_Click(sender As System.Object, e As System.EventArgs) Handles Button7.Click
        Dim rec As CarrecInOut.CarRec = New CarrecInOut.CarRec
        rec.Time = 15600
        rec.velocityX = 8192
        rec.velocityY = 983
        rec.velocityZ = 1638
        rec.XYZRightX = 64
        rec.XYZRightY = 64
        rec.XYZRightZ = 64
        rec.XYZTopX = 64
        rec.XYZTopY = 64
        rec.XYZTopZ = 64
        rec.SteeringAngle = 18
        rec.GasPedalPower = 20
        rec.BreakPedalPower = 50
        rec.Handbrake = 255
        rec.PositionX = 0.34F
        CarrecInOut.record.Add(rec)
        CarrecInOut.writeRRR()
    End Sub

    ''' <summary>
    ''' Clears the output, then runs the numeric dump with onlyInts True: Int16, its scaled value
    ''' and Single at each step.
    ''' </summary>
    Private Sub Button2_Click_1(sender As System.Object, e As System.EventArgs) Handles Button2.Click
        TextBox.Clear()
        readDat(False, True)
    End Sub

    ''' <summary>
    ''' Clears the output, then runs the name scan.
    ''' </summary>
    Private Sub Button3_Click_1(sender As System.Object, e As System.EventArgs) Handles Button3.Click
        TextBox.Clear()
        readDat(True, False)
    End Sub

    Private Sub search_TextChanged(sender As System.Object, e As System.EventArgs) Handles search.TextChanged

    End Sub


    ''' <summary>
    ''' One 48-byte instance record; field order matches the byte order loadTest reads and
    ''' WriteBinaryWPL writes, with Hash at byte 28.
    ''' </summary>
    Public Structure Instance
        Public PositionX As Single
        Public PositionY As Single
        Public PositionZ As Single
        Public RotationX As Single
        Public RotationY As Single
        Public RotationZ As Single
        Public RotationW As Single
        Public Hash As Int32
        Public Unknown1 As UInt32
        Public LOD_Index As Int32
        Public Unknown2 As UInt32
        Public Unknown3 As Single


    End Structure

    ''' <summary>
    ''' One 56-byte car record: six Singles at bytes 0 to 23, Hash at 24 and seven Int32 at 28 to
    ''' 55, the offsets WriteBinaryWPL uses.
    ''' </summary>
    Public Structure ParkedCars
        Public PositionX As Single
        Public PositionY As Single
        Public PositionZ As Single
        Public RotationX As Single
        Public RotationY As Single
        Public RotationZ As Single

        Public Hash As Int32

        Public Unknown1 As Int32
        Public Unknown2 As Int32
        Public Unknown3 As Int32
        Public Unknown4 As Int32

        Public Unknown5 As Int32
        Public Unknown6 As Int32
        Public Unknown7 As Int32

    End Structure

    ''' <summary>
    ''' Mirror of the file header. loadTest sets header, instCount, garageCount and ParkedCars; the
    ''' fields from Cull on are never read from or written to a file by this form.
    ''' </summary>
    Public Structure ptrx
        Public header As Int32
        Public instCount As Int32
        Public unused1 As Int32
        Public garageCount As Int32
        Public ParkedCars As Int32

        Public Cull As Int32
        Public unused2 As Int32
        Public unused3 As Int32
        Public strBig As Int32
        Public lodCull As Int32
        Public Zone As Int32

        Public unused4 As Int32
        Public unused5 As Int32
        Public unused6 As Int32
        Public unused7 As Int32
        Public Blok As Int32
    End Structure
End Class
