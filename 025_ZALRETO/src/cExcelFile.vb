Imports System.IO
Imports System.Text

''' <summary>
''' Writes a one-sheet Excel 2.1 (BIFF2) .xls file record by record, as the grid and list exports call it:
''' CreateFile, SetMargin, SetFont, SetColumnWidth, WriteValue (1-based row and column), CloseFile.
''' Text is stored in code page 936 (a CODEPAGE record tells the reader so).
''' </summary>
Public Class cExcelFile

    ' Each enum carries the names the callers use: FCDataGrid, FCDataGridView and FCListView spell them differently.
    Public Enum ValueTypes
        xlText = 2
        xlsString = 2
        ' FCDataGridView writes its headers and its text cells through this name.
        xllntValues = 2
        xlValues = 1
        xldblValues = 1
        xlsNumeric = 1
    End Enum

    ''' <summary>Horizontal alignment, the low three bits of the third cell attribute byte.</summary>
    Public Enum CellAlignment
        xlHAlignLeft = 1
        xlLeft = 1
        xlHAlignCenter = 2
        xlCenter = 2
        xlsCenterAligned = 2
        xlHAlignRight = 3
        xlRight = 3
    End Enum

    ''' <summary>Font index (0-3, in the order SetFont was called) in the top bits of the second attribute byte.</summary>
    Public Enum CellFont
        xlFont0 = 0
        Body = 0
        Header = 64
        xlCellBold = 64
        ' FCDataGrid writes its headers with this name: the second font it sets (bold).
        xlFont6 = 64
    End Enum

    Public Enum CellHiddenLocked
        NoChange = 0
        xlLocked = 64
    End Enum

    Public Enum MarginTypes
        LeftMargin = &H26
        xlLeftMargin = &H26
        xlsLeftMargin = &H26
        RightMargin = &H27
        xlRightMargin = &H27
        xlsRightMargin = &H27
        TopMargin = &H28
        xlTopMargin = &H28
        xlsTopMargin = &H28
        BottomMargin = &H29
        xlBottomMargin = &H29
        xlsBottomMargin = &H29
    End Enum

    Public Enum FontFormatting
        xlNoFormat = 0
        None = 0
        xlFormat = 0
        xlBold = 1
        Bold = 1
        xlUnderlin = 4
    End Enum

    Private m_stream As FileStream
    Private m_writer As BinaryWriter
    Private ReadOnly m_encoding As Encoding = Encoding.GetEncoding(936)

    Public Sub CreateFile(ByVal FileName As String)
        If File.Exists(FileName) Then File.Delete(FileName)
        m_stream = New FileStream(FileName, FileMode.CreateNew, FileAccess.Write)
        m_writer = New BinaryWriter(m_stream)
        ' BOF: BIFF2 worksheet, then the text code page.
        WriteRecord(&H9, New Byte() {2, 0, &H10, 0})
        WriteRecord(&H42, BitConverter.GetBytes(CShort(936)))
    End Sub

    Public Sub SetMargin(ByVal Margin As MarginTypes, ByVal MarginValue As Double)
        WriteRecord(CInt(Margin), BitConverter.GetBytes(MarginValue))
    End Sub

    ''' <summary>Adds a font (at most four are addressed by CellFont); Height is in points.</summary>
    Public Sub SetFont(ByVal FontName As String, ByVal FontHeight As Object, ByVal FontFormat As FontFormatting)
        Dim name As Byte() = m_encoding.GetBytes(FontName)
        Dim data As New List(Of Byte)
        data.AddRange(BitConverter.GetBytes(CShort(CDbl(FontHeight) * 20)))
        data.AddRange(BitConverter.GetBytes(CShort(FontFormat)))
        data.Add(CByte(Math.Min(name.Length, 255)))
        data.AddRange(name.Take(255))
        WriteRecord(&H31, data.ToArray())
    End Sub

    ''' <summary>Width (in characters) of columns FirstColumn..LastColumn, 1-based.</summary>
    Public Sub SetColumnWidth(ByVal FirstColumn As Integer, ByVal LastColumn As Integer, ByVal WidthValue As Double)
        Dim width As Integer = Math.Max(0, Math.Min(CInt(WidthValue * 256), 65535))
        WriteRecord(&H24, New Byte() {CByte(FirstColumn - 1), CByte(LastColumn - 1), CByte(width And &HFF), CByte(width >> 8)})
    End Sub

    ''' <summary>Writes one cell at Row, Col (1-based); CellFormat is the number format index.</summary>
    Public Sub WriteValue(ByVal ValueType As ValueTypes, ByVal Font As CellFont, ByVal Alignment As CellAlignment, _
                          ByVal HiddenLocked As CellHiddenLocked, ByVal Row As Integer, ByVal Col As Integer, _
                          ByVal Value As Object, Optional ByVal CellFormat As Integer = 0)
        Dim data As New List(Of Byte)
        data.AddRange(BitConverter.GetBytes(CUShort(Row - 1)))
        data.AddRange(BitConverter.GetBytes(CUShort(Col - 1)))
        data.Add(CByte(HiddenLocked))
        data.Add(CByte(CInt(Font) Or (CellFormat And &H3F)))
        data.Add(CByte(Alignment))
        If ValueType = ValueTypes.xlValues Then
            data.AddRange(BitConverter.GetBytes(CDbl(Value)))
            WriteRecord(&H3, data.ToArray())
        Else
            Dim text As Byte() = m_encoding.GetBytes(Convert.ToString(Value))
            data.Add(CByte(Math.Min(text.Length, 255)))
            data.AddRange(text.Take(255))
            WriteRecord(&H4, data.ToArray())
        End If
    End Sub

    Public Sub CloseFile()
        If m_writer Is Nothing Then Exit Sub
        WriteRecord(&HA, New Byte() {})
        m_writer.Close()
        m_writer = Nothing
        m_stream = Nothing
    End Sub

    Private Sub WriteRecord(ByVal RecordType As Integer, ByVal Data As Byte())
        m_writer.Write(CUShort(RecordType))
        m_writer.Write(CUShort(Data.Length))
        m_writer.Write(Data)
    End Sub
End Class
