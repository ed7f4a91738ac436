Imports System.IO
Imports System.Collections.ObjectModel
Public Class CarrecInOut
    ''' <summary>
    ''' Each field maps to one slot of a 32-byte record. Time takes 4 bytes at offset 0 and the
    ''' three velocities take 2 bytes each at 4, 6 and 8. The ten Byte fields fill offsets 10 to 19,
    ''' and the three positions take 4 bytes each at 20, 24 and 28.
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
    ''' Shared by loadRRR and writeRRR, so a load replaces whatever a later write will save.
    ''' </summary>
    Public Shared record As New Collection(Of CarRec)

    Public Shared Sub loadRRR()
        ' This relative path resolves against the process working directory, not the executable
        ' folder.
        Dim fInfo As Byte() = File.ReadAllBytes("test.rrr")

        Dim index As Integer = 0
        Dim lastTime As Integer = 0
        ' Cleared before parsing, so a failed read leaves the list empty or partly filled.
        record.Clear()
        ' CarRec is a structure, so Add stores a copy. Each pass sets every field from bytes 0 to 31
        ' of the record at index.
        Dim zatim As CarRec = New CarRec
        ' A 65-byte file gives index values 0 and 32 (two entries), because 64 is not less than
        ' 64.
        While (index < fInfo.Length - 1)
            For lastTime = 0 To 31
                Console.Write(lastTime)
                Select Case lastTime
                    Case 0
                        Dim retDword() As Integer = New Integer() {0, 0, 0, 0}
                        Buffer.BlockCopy(fInfo, index, retDword, 0, 4)
                        zatim.Time = retDword(0)
                    Case 4
                        Dim retDword() As Short = New Short() {0, 0, 0, 0}
                        Buffer.BlockCopy(fInfo, index + 4, retDword, 0, 2)
                        zatim.velocityX = retDword(0)
                    Case 6
                        Dim retDword() As Short = New Short() {0, 0, 0, 0}
                        Buffer.BlockCopy(fInfo, index + 6, retDword, 0, 2)
                        zatim.velocityY = retDword(0)
                    Case 8
                        Dim retDword() As Short = New Short() {0, 0, 0, 0}
                        Buffer.BlockCopy(fInfo, index + 8, retDword, 0, 2)
                        zatim.velocityZ = retDword(0)
                    Case 10
                        zatim.XYZRightX = fInfo(index + 10)
                    Case 11
                        zatim.XYZRightY = fInfo(index + 11)
                    Case 12
                        zatim.XYZRightZ = fInfo(index + 12)
                    Case 13
                        zatim.XYZTopX = fInfo(index + 13)
                    Case 14
                        zatim.XYZTopY = fInfo(index + 14)
                    Case 15
                        zatim.XYZTopZ = fInfo(index + 15)
                    Case 16
                        zatim.SteeringAngle = fInfo(index + 16)
                    Case 17
                        zatim.GasPedalPower = fInfo(index + 17)
                    Case 18
                        zatim.BreakPedalPower = fInfo(index + 18)
                    Case 19
                        zatim.Handbrake = Byte.Parse(fInfo(index + 19))
                    Case 20
                        Dim retDword() As Single = New Single() {0.0F, 0.0F, 0.0F, 0.0F}
                        Buffer.BlockCopy(fInfo, index + 20, retDword, 0, 4)
                        zatim.PositionX = retDword(0)
                    Case 24
                        Dim retDword() As Single = New Single() {0.0F, 0.0F, 0.0F, 0.0F}
                        Buffer.BlockCopy(fInfo, index + 24, retDword, 0, 4)
                        zatim.PositionY = retDword(0)
                    Case 28
                        Dim retDword() As Single = New Single() {0.0F, 0.0F, 0.0F, 0.0F}
                        Buffer.BlockCopy(fInfo, index + 28, retDword, 0, 4)
                        zatim.PositionZ = retDword(0)
                End Select
            Next
            record.Add(zatim)
            index = index + 32
        End While
    End Sub
    Public Shared Sub writeRRR()

        Dim i As Integer = 0
        ' With no records the existing file is left untouched.
        If record.Count() = 0 Then Exit Sub
        ' A VB array bound is the last index, so this holds 32 * Count + 1 bytes. Two records give
        ' 65 bytes, with a trailing zero.
        Dim outBytes(32 * record.Count()) As Byte
        While (i < record.Count)
            Dim zatim = record(i)

            Dim retDword(0) As Integer
            retDword(0) = zatim.Time
            ' Record i starts at 32 * i. Record 2 starts at 64, and its PositionX is at 84.
            ' BlockCopy writes in the platform byte order.
            Buffer.BlockCopy(retDword, 0, outBytes, (32 * i), 4)

            Dim retDword2(0) As Short
            retDword2(0) = Convert.ToInt16(zatim.velocityX)
            Buffer.BlockCopy(retDword2, 0, outBytes, ((32 * i) + 4), 2)

            retDword2(0) = CShort(zatim.velocityY)
            Buffer.BlockCopy(retDword2, 0, outBytes, ((32 * i) + 6), 2)

            retDword2(0) = CShort(zatim.velocityZ)
            Buffer.BlockCopy(retDword2, 0, outBytes, ((32 * i) + 8), 2)

            Dim retByte(0) As Byte

            retByte(0) = zatim.XYZRightX
            Buffer.BlockCopy(retByte, 0, outBytes, ((32 * i) + 10), 1)

            retByte(0) = CByte(zatim.XYZRightY)
            Buffer.BlockCopy(retByte, 0, outBytes, ((32 * i) + 11), 1)

            retByte(0) = CByte(zatim.XYZRightZ)
            Buffer.BlockCopy(retByte, 0, outBytes, ((32 * i) + 12), 1)

            retByte(0) = CByte(zatim.XYZTopX)
            Buffer.BlockCopy(retByte, 0, outBytes, ((32 * i) + 13), 1)

            retByte(0) = CByte(zatim.XYZTopY)
            Buffer.BlockCopy(retByte, 0, outBytes, ((32 * i) + 14), 1)

            retByte(0) = CByte(zatim.XYZTopZ)
            Buffer.BlockCopy(retByte, 0, outBytes, ((32 * i) + 15), 1)

            retByte(0) = CByte(zatim.SteeringAngle)
            Buffer.BlockCopy(retByte, 0, outBytes, ((32 * i) + 16), 1)

            retByte(0) = CByte(zatim.GasPedalPower)
            Buffer.BlockCopy(retByte, 0, outBytes, ((32 * i) + 17), 1)

            retByte(0) = CByte(zatim.BreakPedalPower)
            Buffer.BlockCopy(retByte, 0, outBytes, ((32 * i) + 18), 1)

            retByte(0) = zatim.Handbrake
            Buffer.BlockCopy(retByte, 0, outBytes, ((32 * i) + 19), 1)

            Dim retSingle(0) As Single
            retSingle(0) = CSng(zatim.PositionX)
            Buffer.BlockCopy(retSingle, 0, outBytes, ((32 * i) + 20), 4)

            retSingle(0) = CSng(zatim.PositionY)
            Buffer.BlockCopy(retSingle, 0, outBytes, ((32 * i) + 24), 4)

            retSingle(0) = CSng(zatim.PositionZ)
            Buffer.BlockCopy(retSingle, 0, outBytes, ((32 * i) + 28), 4)
            i = i + 1
        End While

        ' FileMode.Create truncates any existing file before the bytes are written.
        Using reader As BinaryWriter = New BinaryWriter(File.Open("test.rrr", FileMode.Create))
            For Each bt As Byte In outBytes
                reader.Write(bt)
            Next
        End Using
    End Sub
End Class
