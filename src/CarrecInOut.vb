' Reads and writes a flat binary file of fixed 32-byte car-state records, holding them in the
' shared record collection. loadRRR clears that collection and fills it with one CarRec per
' 32-byte block of test.rrr. writeRRR turns the collection back into the same layout and
' overwrites the file. Both methods hard-code the same byte offsets, so moving a field in one
' means moving it in the other. Multi-byte fields go through Buffer.BlockCopy, which keeps the
' platform's native byte order.
Imports System.IO
Imports System.Collections.ObjectModel
Public Class CarrecInOut
    ''' <summary>
    ''' On disk, Time sits at bytes 0 to 3 and the three 16-bit velocities at 4, 6 and 8. The six
    ''' direction bytes fill 10 to 15, the four control bytes 16 to 19, and the three 32-bit singles
    ''' start at 20, 24 and 28.
    ''' </summary>
    Structure CarRec
        Public Time As Integer
        Public velocityX As Short
        Public velocityY As Short
        Public velocityZ As Short
        Public XYZRightX As Byte
        Public XYZRightY As Byte
        Public XYZRightZ As Byte
        Public XYZTopX As Byte
        Public XYZTopY As Byte
        Public XYZTopZ As Byte
        Public SteeringAngle As Byte
        Public GasPedalPower As Byte
        Public BreakPedalPower As Byte
        Public Handbrake As Byte
        Public PositionX As Single
        Public PositionY As Single
        Public PositionZ As Single
    End Structure

    ''' <summary>
    ''' Shared between loadRRR and writeRRR, so any change made to it between a load and a save ends
    ''' up in the written file.
    ''' </summary>
    Public Shared record As New Collection(Of CarRec)

    Public Shared Sub loadRRR()
        ' The relative name resolves against the process's current directory, and ReadAllBytes
        ' throws if the file cannot be read.
        Dim bytes As Byte() = File.ReadAllBytes("test.rrr")

        Dim index As Integer = 0
        Dim offset As Integer = 0
        ' Clearing first makes a load replace earlier records rather than append to them.
        record.Clear()
        ' CarRec is a structure, so Add stores a copy. Each pass sets every field from bytes 0 to 31
        ' of the record at index.
        Dim rec As CarRec = New CarRec
        While (index < bytes.Length - 1)
            ' Every offset of the record is visited, but only offsets where a field starts match a
            ' case; the others, such as 1 to 3 inside Time, do nothing. For example, the third
            ' record has index 64, so PositionY comes from bytes 88 to 91.
            For offset = 0 To 31
                Console.Write(offset)
                Select Case offset
                    Case 0
                        Dim retDword() As Integer = New Integer() {0, 0, 0, 0}
                        ' BlockCopy counts bytes, not elements, so four bytes fill only
                        ' retDword(0) and the other elements stay zero.
                        Buffer.BlockCopy(bytes, index, retDword, 0, 4)
                        rec.Time = retDword(0)
                    Case 4
                        Dim retWord() As Short = New Short() {0, 0, 0, 0}
                        Buffer.BlockCopy(bytes, index + 4, retWord, 0, 2)
                        rec.velocityX = retWord(0)
                    Case 6
                        Dim retWord() As Short = New Short() {0, 0, 0, 0}
                        Buffer.BlockCopy(bytes, index + 6, retWord, 0, 2)
                        rec.velocityY = retWord(0)
                    Case 8
                        Dim retWord() As Short = New Short() {0, 0, 0, 0}
                        Buffer.BlockCopy(bytes, index + 8, retWord, 0, 2)
                        rec.velocityZ = retWord(0)
                    Case 10
                        rec.XYZRightX = bytes(index + 10)
                    Case 11
                        rec.XYZRightY = bytes(index + 11)
                    Case 12
                        rec.XYZRightZ = bytes(index + 12)
                    Case 13
                        rec.XYZTopX = bytes(index + 13)
                    Case 14
                        rec.XYZTopY = bytes(index + 14)
                    Case 15
                        rec.XYZTopZ = bytes(index + 15)
                    Case 16
                        rec.SteeringAngle = bytes(index + 16)
                    Case 17
                        rec.GasPedalPower = bytes(index + 17)
                    Case 18
                        rec.BreakPedalPower = bytes(index + 18)
                    Case 19
                        rec.Handbrake = bytes(index + 19)
                    Case 20
                        Dim retSingle() As Single = New Single() {0.0F, 0.0F, 0.0F, 0.0F}
                        Buffer.BlockCopy(bytes, index + 20, retSingle, 0, 4)
                        rec.PositionX = retSingle(0)
                    Case 24
                        Dim retSingle() As Single = New Single() {0.0F, 0.0F, 0.0F, 0.0F}
                        Buffer.BlockCopy(bytes, index + 24, retSingle, 0, 4)
                        rec.PositionY = retSingle(0)
                    Case 28
                        Dim retSingle() As Single = New Single() {0.0F, 0.0F, 0.0F, 0.0F}
                        Buffer.BlockCopy(bytes, index + 28, retSingle, 0, 4)
                        rec.PositionZ = retSingle(0)
                End Select
            Next
            record.Add(rec)
            ' Moves to the start of the next 32-byte block.
            index = index + 32
        End While
    End Sub
    Public Shared Sub writeRRR()

        Dim i As Integer = 0
        ' With no records the method returns before opening the file, so an existing test.rrr is
        ' left as it was.
        If record.Count() = 0 Then Exit Sub
        ' Record i is written to bytes 32*i through 32*i+31 of this buffer.
        Dim outBytes(32 * record.Count()) As Byte
        While (i < record.Count)
            Dim rec = record(i)

            Dim retDword(0) As Integer
            retDword(0) = rec.Time
            Buffer.BlockCopy(retDword, 0, outBytes, (32 * i), 4)

            Dim retWord(0) As Short
            retWord(0) = rec.velocityX
            Buffer.BlockCopy(retWord, 0, outBytes, ((32 * i) + 4), 2)

            retWord(0) = rec.velocityY
            Buffer.BlockCopy(retWord, 0, outBytes, ((32 * i) + 6), 2)

            retWord(0) = rec.velocityZ
            Buffer.BlockCopy(retWord, 0, outBytes, ((32 * i) + 8), 2)

            ' BlockCopy needs arrays of primitives, so each field is passed through a one-element
            ' array that is reused for every field of that type.
            Dim retByte(0) As Byte

            retByte(0) = rec.XYZRightX
            Buffer.BlockCopy(retByte, 0, outBytes, ((32 * i) + 10), 1)

            retByte(0) = rec.XYZRightY
            Buffer.BlockCopy(retByte, 0, outBytes, ((32 * i) + 11), 1)

            retByte(0) = rec.XYZRightZ
            Buffer.BlockCopy(retByte, 0, outBytes, ((32 * i) + 12), 1)

            retByte(0) = rec.XYZTopX
            Buffer.BlockCopy(retByte, 0, outBytes, ((32 * i) + 13), 1)

            retByte(0) = rec.XYZTopY
            Buffer.BlockCopy(retByte, 0, outBytes, ((32 * i) + 14), 1)

            retByte(0) = rec.XYZTopZ
            Buffer.BlockCopy(retByte, 0, outBytes, ((32 * i) + 15), 1)

            retByte(0) = rec.SteeringAngle
            Buffer.BlockCopy(retByte, 0, outBytes, ((32 * i) + 16), 1)

            retByte(0) = rec.GasPedalPower
            Buffer.BlockCopy(retByte, 0, outBytes, ((32 * i) + 17), 1)

            retByte(0) = rec.BreakPedalPower
            Buffer.BlockCopy(retByte, 0, outBytes, ((32 * i) + 18), 1)

            retByte(0) = rec.Handbrake
            Buffer.BlockCopy(retByte, 0, outBytes, ((32 * i) + 19), 1)

            Dim retSingle(0) As Single
            retSingle(0) = rec.PositionX
            Buffer.BlockCopy(retSingle, 0, outBytes, ((32 * i) + 20), 4)

            retSingle(0) = rec.PositionY
            Buffer.BlockCopy(retSingle, 0, outBytes, ((32 * i) + 24), 4)

            retSingle(0) = rec.PositionZ
            Buffer.BlockCopy(retSingle, 0, outBytes, ((32 * i) + 28), 4)
            i = i + 1
        End While

        ' FileMode.Create truncates an existing test.rrr, and Using closes the writer and the file
        ' even if a write throws.
        Using writer As BinaryWriter = New BinaryWriter(File.Open("test.rrr", FileMode.Create))
            ' Writes the buffer byte by byte in order, so the file contents match outBytes
            ' exactly.
            For Each bt As Byte In outBytes
                writer.Write(bt)
            Next
        End Using
    End Sub
End Class
