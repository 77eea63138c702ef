' Serializes the primary trace shown on the ZedGraph chart, plus header values held on frmMain,
' into a binary file made of named blocks, and reads such files back as chart curves or header
' values. SaveTelcordiaFile fills one MemoryStream per block and builds the Map block last,
' because Map records the other blocks' byte lengths. It then joins the blocks in map order and
' appends a 16-bit CRC over everything before it. loadTelcordiaTrace walks the same layout with
' fixed seeks, so its offsets line up with files whose fields have the sizes this class writes.
' Strings on both sides are NUL-terminated, and empty values are stored as a single space.
Imports System.IO

Public Class clsTelcordiaFile

    ''' <summary>
    ''' Field initializers run once, when the instance is created, so Wavelength and
    ''' PrimaryCurveName capture the primary trace at that moment. Changing PrimaryTraceIndex later
    ''' does not change what this instance saves.
    ''' </summary>
    Private Wavelength As Short = frmMain.TraceInfo(frmMain.PrimaryTraceIndex, 6)
    ''' <summary>
    ''' Epoch for the 32-bit timestamp: saving stores whole seconds since this date and loading adds
    ''' them back.
    ''' </summary>
    Private Const Jan1970 As Date = #1/1/1970#

    ''' <summary>
    ''' One buffer per block, reused across saves; the five blocks SaveTelcordiaFile writes are
    ''' emptied at its start so repeated saves carry no stale bytes.
    ''' </summary>
    Private MapBlockStream As New System.IO.MemoryStream()
    Private GenParamsBlockStream As New System.IO.MemoryStream()
    Private SupParamsBlockStream As New System.IO.MemoryStream()
    Private FixedParamsBlockStream As New System.IO.MemoryStream()
    Private DataPointsBlockStream As New System.IO.MemoryStream()
    Private KeyEventsBlockStream As New System.IO.MemoryStream()
    Private PrimaryCurveName As String = frmMain.TraceInfo(frmMain.PrimaryTraceIndex, 0)
    ''' <summary>
    ''' Point count of the primary curve. SaveTelcordiaFile sets it before the block builders run,
    ''' and both FixedParamsBlock and DataPointsBlock depend on it.
    ''' </summary>
    Private NumPoints As Integer

    ''' <summary>
    ''' Creates or overwrites ThisFile. Only the final file write is inside Try, so errors while
    ''' building blocks reach the caller, while file errors appear in a message box.
    ''' </summary>
    Public Sub SaveTelcordiaFile(ByVal ThisFile As String)

        Dim Cksum As UShort
        Dim MemStream As MemoryStream = New MemoryStream()

        NumPoints = frmMain.zg1.GraphPane.CurveList(PrimaryCurveName).Points.Count()

        MapBlockStream.SetLength(0)
        GenParamsBlockStream.SetLength(0)
        SupParamsBlockStream.SetLength(0)
        FixedParamsBlockStream.SetLength(0)
        DataPointsBlockStream.SetLength(0)

        GenParamsBlock()
        SupplierParamsBlock()
        FixedParamsBlock()
        DataPointsBlock()
        ' Must come after the other builders, because MapBlock reads their stream lengths.
        MapBlock()

        Dim MyWriter As BinaryWriter = New BinaryWriter(MemStream)

        'write the map block
        MapBlockStream.WriteTo(MemStream)
        ' Blocks go out in the order the map lists them; the loader's fixed seeks depend on this
        ' order.
        GenParamsBlockStream.WriteTo(MemStream)
        SupParamsBlockStream.WriteTo(MemStream)
        FixedParamsBlockStream.WriteTo(MemStream)
        DataPointsBlockStream.WriteTo(MemStream)

        ' The Cksum block is its name followed by the CRC. Its map size of 8 is 6 bytes for
        ' "Cksum" plus NUL and 2 for the UShort. The name is written before the CRC is computed,
        ' so the name is covered by it.
        WriteString(MyWriter, "Cksum")
        ' MyWriter buffers into MemStream, so it must be flushed before Checksum reads the stream.
        MyWriter.Flush()

        Cksum = Checksum(MemStream)

        Dim MyCkSumWriter As BinaryWriter = New BinaryWriter(MemStream)
        ' Checksum moves the stream position while reading, so seek to the end before appending
        ' the CRC.
        MyCkSumWriter.BaseStream.Seek(0, SeekOrigin.End)
        MyCkSumWriter.Write(Cksum)

        Try
            Using ThisStream As System.IO.FileStream = New System.IO.FileStream(ThisFile, IO.FileMode.Create)
            MemStream.WriteTo(ThisStream)
            ThisStream.Close()
            ThisStream.Dispose()
            End Using
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Writes each character through the writer's encoding, then a NUL terminator. Empty input
    ''' becomes a single space, and so does Nothing, since VB treats Nothing = "" as True.
    ''' ReadString therefore returns " " for such fields, not "".
    ''' </summary>
    Private Sub WriteString(ByVal MyWriter As BinaryWriter, ByVal ThisString As String)

        If ThisString = "" Then ThisString = " "
        Dim ThisTempString As Char() = ThisString.ToCharArray()

        For i = 0 To UBound(ThisTempString)
            MyWriter.Write(ThisTempString(i))
        Next
        MyWriter.Write(Chr(0))

    End Sub

    ''' <summary>
    ''' Each entry is a name, the word 200 and a byte length. The map's own length of 86 is a
    ''' constant that holds only while the six names stay as written, with ASCII characters at one
    ''' byte each: Map 4+2+4+2=12, GenParams 10+2+4=16, SupParams 16, FxdParams 16, DataPts
    ''' 8+2+4=14, Cksum 6+2+4=12. The 6 counts the entries, Map included.
    ''' </summary>
    Private Sub MapBlock()

        Dim MapWriter As New BinaryWriter(MapBlockStream)

        WriteString(MapWriter, "Map")
        MapWriter.Write(CUShort(200))
        MapWriter.Write(86)
        MapWriter.Write(CShort(6))

        WriteString(MapWriter, "GenParams")
        MapWriter.Write(CUShort(200))
        MapWriter.Write(CInt(GenParamsBlockStream.Length))

        WriteString(MapWriter, "SupParams")
        MapWriter.Write(CUShort(200))
        MapWriter.Write(CInt(SupParamsBlockStream.Length))


        WriteString(MapWriter, "FxdParams")
        MapWriter.Write(CUShort(200))
        MapWriter.Write(CInt(FixedParamsBlockStream.Length))

        WriteString(MapWriter, "DataPts")
        MapWriter.Write(CUShort(200))
        MapWriter.Write(CInt(DataPointsBlockStream.Length))

        WriteString(MapWriter, "Cksum")
        MapWriter.Write(CUShort(200))
        MapWriter.Write(8)

        MapWriter.Flush()

    End Sub

    ''' <summary>
    ''' Reloads frmMain.Header from the primary trace file, then copies selected slots. The pairing
    ''' of slots to fields mirrors the Header assignments in loadTelcordiaTrace, so a file saved
    ''' here reads back into the same slots.
    ''' </summary>
    Private Sub GenParamsBlock()

        Dim MyWriter As New BinaryWriter(GenParamsBlockStream)

        Dim City As String = " "
        Dim OTDRSetup As String = " "
        Dim FiberType As Short
        Dim NumberOfFlashes As Integer = 0
        Dim TypeOfAverage As Integer = 0

        frmMain.ReadHeader(frmMain.TraceInfo(frmMain.PrimaryTraceIndex, 0))

        If frmMain.Header(7) <> Nothing Then City = frmMain.Header(7)
        If frmMain.Header(8) <> Nothing Then OTDRSetup = frmMain.Header(8)

        Dim Operator1 As String = " "
        If frmMain.Header(11) <> Nothing Then Operator1 = frmMain.Header(11)
        Dim Operator2 As String = " "
        If frmMain.Header(12) <> Nothing Then Operator2 = frmMain.Header(12)
        Dim Operator3 As String = " "
        If frmMain.Header(10) <> Nothing Then Operator3 = frmMain.Header(10)
        Dim TraceName As String = " "
        If frmMain.Header(6) <> Nothing Then TraceName = frmMain.Header(6)
        Dim CableIDNumber As String = " "
        If frmMain.Header(13) <> Nothing Then CableIDNumber = frmMain.Header(13)

        ' Wavelengths 1310, 1490 and 1550 are tagged 652 and every other wavelength 651. The
        ' loader turns 652 into "SingleMode" and 651 into "MultiMode".
        Select Case Wavelength
            Case 1310, 1490, 1550
                FiberType = 652
            Case Else
                FiberType = 651
        End Select

        WriteString(MyWriter, "GenParams")
        MyWriter.Write(CChar("E"))
        MyWriter.Write(CChar("N"))
        WriteString(MyWriter, City)
        WriteString(MyWriter, OTDRSetup)
        MyWriter.Write(FiberType)
        MyWriter.Write(Wavelength)
        WriteString(MyWriter, Operator1)
        WriteString(MyWriter, Operator2)
        WriteString(MyWriter, Operator3)
        ' These two characters and the two Integers after them make up the 10 bytes the loader
        ' skips after the operator strings.
        MyWriter.Write(CChar("B"))
        MyWriter.Write(CChar("C"))
        MyWriter.Write(NumberOfFlashes)
        MyWriter.Write(TypeOfAverage)
        WriteString(MyWriter, TraceName)
        WriteString(MyWriter, CableIDNumber)

        MyWriter.Flush()

    End Sub

    ''' <summary>
    ''' Model and serial are each written twice. On load, the strings after the block name land in
    ''' TraceTitle, CableIDNumber and CableID. CableIDNumber and CableID go back into Header(5) and
    ''' Header(4), the same slots read here.
    ''' </summary>
    Private Sub SupplierParamsBlock()

        Dim MyWriter As New BinaryWriter(SupParamsBlockStream)

        Dim ModelNumber As String = frmMain.Header(5)
        Dim SerialNumber As String = frmMain.Header(4)
        Dim SoftwareVersion As String = "2.x"
        Dim OtherInfo As String = " "

        WriteString(MyWriter, "SupParams")
        WriteString(MyWriter, My.Settings.Company)
        WriteString(MyWriter, ModelNumber)
        WriteString(MyWriter, SerialNumber)
        WriteString(MyWriter, ModelNumber)
        WriteString(MyWriter, SerialNumber)
        WriteString(MyWriter, SoftwareVersion)
        WriteString(MyWriter, OtherInfo)

        MyWriter.Flush()

    End Sub

    ''' <summary>
    ''' Field order and widths here fix the loader's seeks. After the timestamp and "km", the loader
    ''' skips 12 bytes (wavelength, two Integers, IORPrimary) and reads BackscatterCoefficent,
    ''' PulseWidth, NumberDataPoints, SamplingResolution and DistanceRange. It then skips the 48
    ''' bytes from temp through Spare.
    ''' </summary>
    Private Sub FixedParamsBlock()

        Dim PrimaryCurve As ZedGraph.CurveItem = frmMain.zg1.GraphPane.CurveList(PrimaryCurveName)

        Dim MyWriter As New BinaryWriter(FixedParamsBlockStream)

        Dim TimeStamp As UInteger
        Dim Acquisition_Offset As Integer = 0
        Dim Acquisition_OffsetDistance As Integer = 0
        Dim IORPrimary As Short = 1
        Dim IORSecondary As Short = 1000
        Dim BackscatterCoefficent As Short
        Dim NumberDataPoints As Integer
        Dim DistanceRange As Short
        Dim PulseWidth As Integer
        Dim SamplingResolution As Integer
        Dim LossThresh As UShort
        Dim RefThresh As UShort = 40000
        Dim SlopeThresh As UShort = 3000
        Dim EndOfFiber As Integer
        Dim NoiseFloorLevel As Integer
        Dim NoiseFloorScalingFactor As Integer = 0
        Dim PowerOffsetFirstPoint As Integer = 65535
        Dim LossCoeffOffset As Integer = 0
        Dim Spare(3) As Integer
        Dim Counter As Short

        'get fiber range
        Dim ThisVal As Double
        ' The range name picks a multiplier of 1, 4 or 16, and a value of 4 in TraceInfo column 2
        ' doubles it. An unmatched name leaves ThisVal at 0.
        Select Case frmMain.TraceInfo(frmMain.PrimaryTraceIndex, 5)
            Case "Short"
                ThisVal = 1 * frmMain.DistanceFactor
            Case "Medium"
                ThisVal = 4 * frmMain.DistanceFactor
            Case "Long"
                ThisVal = 16 * frmMain.DistanceFactor
        End Select

        If frmMain.TraceInfo(frmMain.PrimaryTraceIndex, 2) = 4 Then ThisVal *= 2

        ' DistanceFactor cancels, so the result is multiplier × 500000; for example, Medium with
        ' column 2 at 4 gives 4 × 2 × 500000 = 4000000.
        PulseWidth = ThisVal / frmMain.DistanceFactor * 500000.0

        'number of data points
        NumberDataPoints = NumPoints

        'sample resolution
        SamplingResolution = frmMain.TraceInfo(frmMain.PrimaryTraceIndex, 1) * 100000.0

        'Distance range
        DistanceRange = 800

        'loss threshold
        Dim temp As Integer = 255
        ' 255 × 0.23529411764705882 evaluates to 60. temp itself is written as a separate Integer
        ' just before LossThresh.
        LossThresh = temp * 0.23529411764705882

        'end of fiber
        EndOfFiber = PrimaryCurve.Points(PrimaryCurve.Points.Count - 1).X / frmMain.DistanceFactor * 500000.0

        'noise floor level
        NoiseFloorLevel = 0

        Call WriteString(MyWriter, "FxdParams")


        'populate the structure
        Dim MyAcquisitionTime As Date
        ' Defaults to the trace file's creation time. A Header(2) value replaces it only when it
        ' converts to a Date; otherwise the exception is swallowed and the file time stays.
        MyAcquisitionTime = File.GetCreationTime(PrimaryCurveName)
        If frmMain.Header(2) <> Nothing Then
            Try
                MyAcquisitionTime = frmMain.Header(2)
            Catch ex As Exception

            End Try
        End If
        Dim Duration As System.TimeSpan = MyAcquisitionTime - Jan1970
        ' Whole seconds since the epoch in local time; for example, 1/2/1970 00:00 gives 86400.
        TimeStamp = Duration.TotalSeconds

        ' The backscatter slot carries the range: Short 40, Medium 500, anything else 1000. The
        ' loader maps 40 and 500 back and treats every other value as Long.
        Select Case frmMain.TraceInfo(frmMain.PrimaryTraceIndex, 5)
            Case "Short"
                BackscatterCoefficent = 40
            Case "Medium"
                BackscatterCoefficent = 500
            Case Else
                BackscatterCoefficent = 1000
        End Select

        Spare(0) = 0
        Spare(1) = 0
        Spare(2) = 0
        Spare(3) = 0

        MyWriter.Write(TimeStamp)
        MyWriter.Write(CChar("k"))
        MyWriter.Write(CChar("m"))
        MyWriter.Write(Wavelength)
        MyWriter.Write(Acquisition_Offset)
        MyWriter.Write(Acquisition_OffsetDistance)
        MyWriter.Write(IORPrimary)
        MyWriter.Write(BackscatterCoefficent)
        MyWriter.Write(PulseWidth)
        MyWriter.Write(NumberDataPoints)
        MyWriter.Write(SamplingResolution)
        MyWriter.Write(DistanceRange)
        MyWriter.Write(temp)
        MyWriter.Write(LossThresh)
        MyWriter.Write(EndOfFiber)
        MyWriter.Write(NoiseFloorLevel)
        MyWriter.Write(NoiseFloorScalingFactor)
        MyWriter.Write(CUShort(PowerOffsetFirstPoint))
        MyWriter.Write(IORSecondary)
        MyWriter.Write(CUShort(LossCoeffOffset))
        MyWriter.Write(CUShort(200))
        MyWriter.Write(RefThresh)
        MyWriter.Write(SlopeThresh)
        MyWriter.Write(CChar("S"))
        MyWriter.Write(CChar("T"))
        For Counter = 0 To 3
            MyWriter.Write(Spare(Counter))
        Next Counter

        MyWriter.Flush()

    End Sub

    Private Sub KeyEventsBlock()

        Dim MyWriter As New BinaryWriter(KeyEventsBlockStream)
        Dim EventCount, PrevEvent, NextEvent As Short

        WriteString(MyWriter, "KeyEvents")
        MyWriter.Write(CShort(1))
        For EventCount = 0 To 1
            MyWriter.Write(CShort(1)) 'eventnumber
            MyWriter.Write(CLng(0))   'distance to previous event
            MyWriter.Write(CShort(0)) 'attenuation coefficient
            MyWriter.Write(CShort(0)) 'splice loss
            MyWriter.Write(CLng(-45000)) 'reflectance
            MyWriter.Write(CChar("1")) 'event type
            MyWriter.Write(CChar("F")) 'event type
            For NextEvent = 0 To 3
                MyWriter.Write(CChar("9")) 'event type
            Next NextEvent
            MyWriter.Write(CChar("2")) 'end of previous event
            MyWriter.Write(CChar("P")) 'end of previous event
            For PrevEvent = 0 To 4
                MyWriter.Write(CLng(0)) 'user supplied information (previous event)
            Next PrevEvent

            WriteString(MyWriter, " ") 'comment
        Next EventCount

        MyWriter.Write(CLng(0)) 'fiber end
        MyWriter.Write(CLng(0)) 'noise floor
        MyWriter.Write(CLng(0)) 'noise floor reference
        MyWriter.Write(CUShort(25000)) 'NULL feature id
        MyWriter.Write(CLng(0)) 'NULL feature end
        MyWriter.Write(CLng(0)) 'NULL feature total loss amplitude

        MyWriter.Flush()


    End Sub

    ''' <summary>
    ''' The header is the name, the count, a Short 1, the count again and a Short 1000, 20 bytes
    ''' that the loader skips. Each sample is the curve Y minus the txtTraceOffset value, clamped to
    ''' at most 24, then stored as (24 − value) × 1000. For example, Y 10.5 with offset 0.5 gives 10
    ''' and is stored as 14000; the loader computes 24 − 14000/1000 = 10, so the offset is not added
    ''' back.
    ''' </summary>
    Private Sub DataPointsBlock()

        Dim MyWriter As New BinaryWriter(DataPointsBlockStream)

        Dim DataPoints As Integer = Me.NumPoints
        Dim AttenAtPoint As Double
        Dim StoredValue As Integer
        Dim Counter As Integer

        WriteString(MyWriter, "DataPts")
        MyWriter.Write(DataPoints)
        MyWriter.Write(CShort(1))
        MyWriter.Write(DataPoints)
        MyWriter.Write(CShort(1000))

        For Counter = 0 To DataPoints - 1

            AttenAtPoint = frmMain.zg1.GraphPane.CurveList(PrimaryCurveName).Points(Counter).Y - CDbl(frmMain.txtTraceOffset.Text)
            If AttenAtPoint > 24 Then AttenAtPoint = 24
            ' Double to Integer rounds to the nearest whole number, with ties to even, so 13999.6
            ' is stored as 14000.
            StoredValue = (24 - AttenAtPoint) * 1000.0
            MyWriter.Write(CUShort(StoredValue))

        Next Counter

        MyWriter.Flush()

    End Sub

    ''' <summary>
    ''' Bitwise CRC-16 with polynomial &amp;H1021 and a starting register of &amp;HFFFF, feeding
    ''' each byte most significant bit first. After the last real byte, two zero bytes pass through
    ''' (TruncatedByteCounter goes 0, 1, 2, then exits), which flushes all message bits out of the
    ''' register. The stream is left positioned at its end.
    ''' </summary>
    Private Function Checksum(ByVal MyStream As MemoryStream) As UShort

        Dim MyRegister As UInt16
        Dim MyReader As BinaryReader = New BinaryReader(MyStream)
        MyReader.BaseStream.Seek(0, SeekOrigin.Begin)
        MyRegister = 65535

        Dim CurrentByte As Byte = MyReader.ReadByte()

        Dim TruncatedByteCounter As Integer = 0
        While True

            For BitCounter As Short = 0 To 7 'loop through bits left to right

                ' Takes the top bit; the later left shift of the Byte drops it, so the next pass
                ' sees the following bit.
                Dim CurrentBit As Byte = CByte(CurrentByte >> 7)

                If CUShort(MyRegister >> 15) = 1 Then

                    ' Shifting a UInt16 left discards its top bit, which leaves bit 0 clear for
                    ' CurrentBit without overflow. The XOR applies only when the discarded bit was
                    ' 1.
                    MyRegister = (MyRegister << 1) + CurrentBit
                    MyRegister = MyRegister Xor &H1021
                Else
                    MyRegister = (MyRegister << 1) + CurrentBit
                End If

                CurrentByte = CurrentByte << 1
            Next

            If MyReader.BaseStream.Position <> MyReader.BaseStream.Length Then
                CurrentByte = MyReader.ReadByte()
            Else
                If TruncatedByteCounter = 2 Then
                    Exit While
                Else
                    CurrentByte = 0
                    TruncatedByteCounter += 1
                End If
            End If
        End While

        Checksum = MyRegister

    End Function
    ''' <summary>
    ''' TraceNumber 0 to 4 loads the trace as a chart curve and fills that TraceInfo slot; any
    ''' higher number fills only frmMain.Header. Any exception, including ReadString running past
    ''' the end, closes the file, shows a message and clears that TraceInfo slot.
    ''' </summary>
    Public Sub loadTelcordiaTrace(ByVal TraceName As String, ByVal TraceNumber As Short)

        Dim ThisFile As System.IO.FileStream
        Dim MyBinReader As BinaryReader
        Dim Country As String
        Dim City As String
        Dim OTDRSetup As String
        Dim CurveType As String
        Dim OTDRSN As String
        Dim Wavelength As Short

        Try

            ThisFile = New System.IO.FileStream(TraceName, IO.FileMode.Open, IO.FileAccess.Read)
            MyBinReader = New BinaryReader(ThisFile)

            ' In a file saved by this class, offset 98 is the 86-byte map, plus 10 bytes for
            ' "GenParams" and its NUL, plus the two language characters, so the next read is the
            ' first GenParams string.
            MyBinReader.BaseStream.Seek(98, System.IO.SeekOrigin.Begin)

            Country = ReadString(MyBinReader)
            City = ReadString(MyBinReader)

            'What type of file is this
            Dim FileType As Integer = MyBinReader.ReadInt16

            OTDRSetup = Nothing
            Select Case FileType
                Case 652 'single mode
                    OTDRSetup = "SingleMode"
                Case 651 'multimode
                    OTDRSetup = "MultiMode"
            End Select

            Wavelength = MyBinReader.ReadInt16
            Dim Operator1 As String = ReadString(MyBinReader)
            Dim Operator2 As String = ReadString(MyBinReader)
            Dim Operator3 As String = ReadString(MyBinReader)

            ' Skips the two build characters and the two Integers written after the operators.
            MyBinReader.BaseStream.Seek(10, SeekOrigin.Current)

            CurveType = ReadString(MyBinReader)
            OTDRSN = ReadString(MyBinReader)

            ' Skips "SupParams" and its NUL.
            MyBinReader.BaseStream.Seek(10, SeekOrigin.Current)

            Dim TraceTitle As String = ReadString(MyBinReader)
            Dim CableIDNumber As String = ReadString(MyBinReader)

            Dim CableID As String

            ' The five strings after CableID are model, serial, software version, other info and
            ' "FxdParams" with its NUL, which leaves the reader at the timestamp.
            CableID = ReadString(MyBinReader)
            ReadString(MyBinReader)
            ReadString(MyBinReader)
            ReadString(MyBinReader)
            ReadString(MyBinReader)
            ReadString(MyBinReader)


            Dim MyDuration As UInteger = MyBinReader.ReadUInt32

            If TraceNumber < 5 Then
                frmMain.TraceInfo(TraceNumber, 0) = TraceName
                frmMain.TraceInfo(TraceNumber, 6) = Wavelength.ToString()
                ' CurveType now takes the two unit characters. Only the Header branch uses the
                ' string read earlier.
                CurveType = MyBinReader.ReadChar()
                CurveType &= MyBinReader.ReadChar()
                ' Skips wavelength, the two offset Integers and IORPrimary: 2+4+4+2 bytes.
                MyBinReader.BaseStream.Seek(12, IO.SeekOrigin.Current)
                Dim ThisRange As Short = MyBinReader.ReadInt16
                Select Case ThisRange
                    Case 40
                        frmMain.TraceInfo(TraceNumber, 5) = "Short"
                    Case 500
                        frmMain.TraceInfo(TraceNumber, 5) = "Medium"
                    Case Else
                        frmMain.TraceInfo(TraceNumber, 5) = "Long"
                End Select

                ' Reverses the save scaling; for example, 2000000 / 500000000 gives 0.004 ×
                ' DistanceFactor. It is then scaled by 1.5 / ThisIndex and used as the X step
                ' between points.
                Dim MaxX As Double = (MyBinReader.ReadInt32) / 500000000.0 * frmMain.DistanceFactor
                Dim NumPoints As Integer = MyBinReader.ReadInt32
                ' More than 1000 points sets column 2 to "4", the same value that doubles the
                ' multiplier on save.
                If NumPoints > 1000 Then
                    frmMain.TraceInfo(TraceNumber, 2) = "4"
                Else
                    frmMain.TraceInfo(TraceNumber, 2) = "1"
                End If
                ' Resolution was saved × 100000, so 150000 reads back as 1.5, which makes the step
                ' factor 1.5 / 1.5 = 1.
                Dim ThisIndex As Double = (MyBinReader.ReadInt32) / 100000.0
                frmMain.TraceInfo(TraceNumber, 1) = ThisIndex.ToString()
                MaxX *= 1.5 / ThisIndex
                frmMain.TraceInfo(TraceNumber, 8) = MyBinReader.ReadInt16.ToString()
                ' Skips the 48 remaining fixed-parameter bytes and the 20-byte DataPts header to
                ' reach the first sample.
                MyBinReader.BaseStream.Seek(68, SeekOrigin.Current)
                Dim MyPointList As ZedGraph.PointPairList = New ZedGraph.PointPairList

                Dim ThisOffset As Double = 0,
                    ThisVal As Double
                For K As Integer = 0 To NumPoints - 1
                    ThisVal = 24 - (MyBinReader.ReadUInt16) / 1000.0
                    MyPointList.Add(K * MaxX, ThisVal)
                Next K

                Dim ThisColor As System.Drawing.Color
                ' Slots 0 to 4 each get a fixed colour.
                Select Case TraceNumber
                    Case 0
                        ThisColor = Drawing.Color.Red
                    Case 1
                        ThisColor = Drawing.Color.Blue
                    Case 2
                        ThisColor = Drawing.Color.Green
                    Case 3
                        ThisColor = Drawing.Color.Brown
                    Case 4
                        ThisColor = Drawing.Color.Purple
                End Select
                frmMain.zg1.GraphPane.AddCurve(TraceName, MyPointList, ThisColor, ZedGraph.SymbolType.Default)
            Else
                frmMain.Header(0) = Nothing
                frmMain.Header(1) = Nothing
                ' Only the date part of the timestamp is kept, in short date format.
                frmMain.Header(2) = Jan1970.AddSeconds(MyDuration).ToShortDateString()
                frmMain.Header(3) = Nothing
                frmMain.Header(4) = CableID
                frmMain.Header(5) = CableIDNumber
                frmMain.Header(6) = CurveType
                frmMain.Header(7) = Country
                frmMain.Header(8) = City
                frmMain.Header(9) = OTDRSetup
                frmMain.Header(10) = Operator3
                frmMain.Header(11) = Operator1
                frmMain.Header(12) = Operator2
                frmMain.Header(13) = OTDRSN
            End If

            MyBinReader.Close()

        Catch ex As Exception
            If ThisFile IsNot Nothing Then ThisFile.Close()
            MessageBox.Show("There Is a Problem Opening This File.  Either It Is Not The Proper Format, or It Is Corrupt")
            frmMain.ClearTraceInfo(TraceNumber)
        End Try

    End Sub
    ''' <summary>
    ''' Collects characters until a NUL. Reaching the end of the stream raises an exception instead
    ''' of returning, and the loader's Try handles it.
    ''' </summary>
    Private Function ReadString(ByVal reader As BinaryReader) As String

        Dim ThisChar As Char
        Dim ThisString As String = ""

        While True

            ThisChar = reader.ReadChar
            If ThisChar = Chr(0) Then Exit While
            ThisString &= ThisChar

        End While

        ReadString = ThisString


    End Function

End Class
