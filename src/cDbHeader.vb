Imports System.Runtime.InteropServices

''' <summary>
''' This class represents a database header with a maximum of 50 fields.
''' </summary>
''' <remarks></remarks>
Friend Class CDbHeader

    ''' <summary>
    ''' This enumeration collects flags for a DB header status.
    ''' </summary>
    ''' <remarks></remarks>
    Enum dbHeaderStatusFlags
        ''' <summary>
        ''' Only allFieldsDefined is ever set by this class, in updateDbHeader.
        ''' </summary>
        allFieldsDefined = 1
        headerSaved = 2
    End Enum
    ''' <summary>
    ''' The structure with database header fields.
    ''' </summary>
    ''' <remarks></remarks>
    <StructLayout(LayoutKind.Sequential, [Pack]:=1)> _
Public Structure db_header_t
        ''' <summary>Crc16&quot;</summary>
        ''' <remarks></remarks>
        Public crc16 As UInt16

        ''' <summary>Kennung &quot;DB0&quot;+0x00</summary>
        ''' <remarks></remarks>
        <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> _
        Public kennungDB0() As Byte

        ''' <summary>Header version</summary>
        ''' <remarks></remarks>
        Public headerVersion As Byte

        ''' <summary>Number of Data Base Fields (Several Columns)</summary>
        ''' <remarks></remarks>
        Public numFields As Byte

        ''' <summary>Record length</summary>
        ''' <remarks></remarks>
        Public recordLen As UInt16

        ''' <summary>Position of every column in the Data Set</summary>
        ''' <remarks></remarks>
        <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=50)> _
        Public fieldOffsets() As UInt16

        ''' <summary>Column size (Length of each component of the registry)</summary>
        ''' <remarks></remarks>
        <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=50)> _
        Public fieldSizes() As Byte

        ''' <summary>Column flags (Flags for the components of the record)</summary>
        ''' <remarks></remarks>
        <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=50)> _
        Public fieldFlags() As Byte

        ''' <summary>Column types (A, S, N, D, V(Value))</summary>
        ''' <remarks></remarks>
        <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=50)> _
        Public fieldTypes() As Byte

        ''' <summary>Max. number of data sets</summary>
        ''' <remarks></remarks>
        Public maxDatasets As UInt32

        ''' <summary>field number VID</summary>
        ''' <remarks></remarks>
        Public fieldNumber_VID As Byte

        ''' <summary>field number ALERTNO</summary>
        ''' <remarks></remarks>
        Public fieldNumber_ALERTNO As Byte

        ''' <summary>Database header status flags</summary>
        ''' <remarks></remarks>
        Public db_header_status_flags_t As Byte

        ''' <summary>status2</summary>
        ''' <remarks></remarks>
        Public status2 As Byte

        ''' <summary>status3</summary>
        ''' <remarks></remarks>
        Public status3 As Byte

        ''' <summary>last db look up column</summary>
        ''' <remarks></remarks>
        Public lastDbLookUpColumn As Byte

        ''' <summary>Number Data Sets</summary>
        ''' <remarks></remarks>
        Public numDatasets As UInt32

        ''' <summary>Name of the Database</summary>
        ''' <remarks></remarks>
        <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=21)> _
        Public dbName() As Byte

        ''' <summary>Reserve</summary>
        ''' <remarks></remarks>
        <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=39)> _
        Public reserve() As Byte
    End Structure

    ''' <summary>
    ''' The header image; its arrays are created by New(numFields) or come with the structure passed
    ''' to New(db_header_t), and the index accessors assume 50-entry column arrays.
    ''' </summary>
    Private m_dbHeader As db_header_t

    ''' <summary>
    ''' Returns the size of the database header.
    ''' </summary>
    ''' <returns>The number of bytes.</returns>
    ''' <remarks></remarks>
    Public Shared Function get_size() As Integer
        ' With Pack 1 this is 334 bytes: 2 CRC, 4 identifier, 1 version, 1 field count, 2 record
        ' length, 100 offsets, 50 each for sizes, flags and types, 4 max datasets, 6 single-byte
        ' fields, 4 dataset count, 21 name and 39 reserve.
        Return Marshal.SizeOf(GetType(db_header_t))
    End Function

    ''' <summary>
    ''' Class constructor. The header will be initialized with default values.
    ''' </summary>
    ''' <param name="numFields">Number of fields.</param>
    ''' <remarks></remarks>
    Public Sub New(ByVal numFields As Integer)
        ' Each array gets exactly its marshalled size so that get_header_as_byte_array yields the
        ' same 334 bytes as get_size; all column entries start at zero, which marks a column as
        ' undefined.
        Me.m_dbHeader = New db_header_t
        Me.m_dbHeader.fieldOffsets = New UInt16(CDb.MAX_FIELD_INDEX_IN_DB) {}
        Me.m_dbHeader.fieldSizes = New Byte(CDb.MAX_FIELD_INDEX_IN_DB) {}
        Me.m_dbHeader.fieldFlags = New Byte(CDb.MAX_FIELD_INDEX_IN_DB) {}
        Me.m_dbHeader.fieldTypes = New Byte(CDb.MAX_FIELD_INDEX_IN_DB) {}
        Me.m_dbHeader.dbName = New Byte(21 - 1) {}
        Me.m_dbHeader.reserve = New Byte((39 - 1)) {}

        Me.m_dbHeader.kennungDB0 = New Byte((4 - 1)) {}
        ' The identifier is the three characters D, B and 0 followed by a zero byte.
        Me.m_dbHeader.kennungDB0(0) = Asc("D"c)
        Me.m_dbHeader.kennungDB0(1) = Asc("B"c)
        Me.m_dbHeader.kennungDB0(2) = Asc("0"c)
        Me.m_dbHeader.kennungDB0(3) = 0
        Me.m_dbHeader.headerVersion = 1

        ' Only the count is set here; offsets, record length and status are filled in by
        ' registerFieldDefinition once every column below numFields has a non-zero size.
        Me.m_dbHeader.numFields = numFields
    End Sub
    Public Sub New(ByVal dbHeader As db_header_t)
        ' Takes the structure as given, including its crc16, which is the value isCrcOk checks.
        Me.m_dbHeader = dbHeader
    End Sub
    Public Sub setNumDatasets(numDatasets As Integer)
        Me.m_dbHeader.numDatasets = numDatasets
    End Sub

    ''' <summary>
    ''' Gets the total length of a dataset.
    ''' </summary>
    ''' <returns>The length in bytes.</returns>
    ''' <remarks></remarks>
    Public Function getRecordLen() As Integer
        Return Me.m_dbHeader.recordLen
    End Function
    ''' <summary>
    ''' Returns the number of fields.
    ''' </summary>
    ''' <returns>The number of fields.</returns>
    ''' <remarks></remarks>
    Public Function getNumFields() As Integer
        Return Me.m_dbHeader.numFields
    End Function
    ''' <summary>
    ''' Get the field length of the dataset at the given index.
    ''' </summary>
    ''' <param name="fieldIndex">The field index (zero based).</param>
    ''' <returns>The field length in bytes.</returns>
    ''' <remarks></remarks>
    Public Function getFieldLength(fieldIndex As Integer) As Byte
        ' Indexes outside 0 to 49 return 0, the same value an unregistered column has.
        If fieldIndex < 0 Then Return 0
        If fieldIndex > CDb.MAX_FIELD_INDEX_IN_DB Then Return 0
        Return Me.m_dbHeader.fieldSizes(fieldIndex)
    End Function
    ''' <summary>
    ''' Get the offset of the given field. Only standard fields have a valid offset, nonstandard fields have a offset with value 0.
    ''' </summary>
    ''' <param name="fieldIndex">The field index (zero based).</param>
    ''' <returns>The offset in bytes (ushort).</returns>
    ''' <remarks></remarks>
    Public Function getFieldOffset(fieldIndex As Integer) As Integer
        ' Offsets count from the start of a record and include its 2 leading bytes, so the first
        ' column is at 2.
        If fieldIndex < 0 Then Return 0
        If fieldIndex > CDb.MAX_FIELD_INDEX_IN_DB Then Return 0
        Return Me.m_dbHeader.fieldOffsets(fieldIndex)
    End Function
    ''' <summary>
    ''' Returns the type of the field at the given index.
    ''' </summary>
    ''' <param name="fieldIndex">The field index (zero based).</param>
    ''' <returns>The field index (Byte).</returns>
    ''' <remarks></remarks>
    Public Function getFieldType(fieldIndex As Integer) As Byte
        ' Out-of-range indexes give type 0, as for an undefined column.
        If fieldIndex < 0 Then Return 0
        If fieldIndex > CDb.MAX_FIELD_INDEX_IN_DB Then Return 0
        Return Me.m_dbHeader.fieldTypes(fieldIndex)
    End Function
    ''' <summary>
    ''' Returns the name of the database.
    ''' </summary>
    ''' <returns>The database name.</returns>
    ''' <remarks></remarks>
    Public Function getDataBaseName() As String
        Return CConvert.byteArrayToString(Me.m_dbHeader.dbName)
    End Function
    ''' <summary>
    ''' Sets the database name.
    ''' </summary>
    ''' <param name="name">The name.</param>
    ''' <remarks></remarks>
    Public Sub setDataBaseName(name As String)
        ' Cut to 20 characters so that the 21-byte name keeps room for the trailing 0 passed as
        ' filler.
        If name.Length > 20 Then name = name.Substring(0, 20)
        Me.m_dbHeader.dbName = CConvert.stringToByteArray(name, 21, 0)
    End Sub


    ''' <summary>
    ''' Returns the Datasets as a byte array (LLRF).
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function getBin() As Byte()
        ' The manual layout is checksummed by setCrcLeft in the returned array only; the crc16
        ' member of the structure is not changed here, so isCrcOk still sees its earlier value.
        Dim bin() As Byte = Me.get_header_as_byte_array
        Dim crc16 As New CCrc16
        crc16.setCrcLeft(bin)
        Return bin
    End Function

    ''' <summary>
    ''' Returns the header as byte array
    ''' </summary>
    ''' <returns>The array.</returns>
    ''' <remarks></remarks>
    Private Function get_header_as_byte_array() As Byte()
        ' Fields are written one by one in declaration order, multi-byte values little-endian,
        ' instead of through the marshaller; the array lengths set in the constructor keep this
        ' equal in size to get_size.
        Dim bin As New List(Of Byte)
        Dim abCrc16() As Byte = CConvert.uint16_to_bytes_le(Me.m_dbHeader.crc16)
        bin.Add(abCrc16(0))
        bin.Add(abCrc16(1))
        bin.AddRange(Me.m_dbHeader.kennungDB0)
        bin.Add(Me.m_dbHeader.headerVersion)
        bin.Add(Me.m_dbHeader.numFields)
        bin.AddRange(CConvert.uint16_to_bytes_le(Me.m_dbHeader.recordLen))
        bin.AddRange(CConvert.uint16_array_to_bytes_le(Me.m_dbHeader.fieldOffsets))
        bin.AddRange(Me.m_dbHeader.fieldSizes)
        bin.AddRange(Me.m_dbHeader.fieldFlags)
        bin.AddRange(Me.m_dbHeader.fieldTypes)
        bin.AddRange(CConvert.uint32_to_bytes_le(Me.m_dbHeader.maxDatasets))
        bin.Add(Me.m_dbHeader.fieldNumber_VID)
        bin.Add(Me.m_dbHeader.fieldNumber_ALERTNO)
        bin.Add(Me.m_dbHeader.db_header_status_flags_t)
        bin.Add(Me.m_dbHeader.status2)
        bin.Add(Me.m_dbHeader.status3)
        bin.Add(Me.m_dbHeader.lastDbLookUpColumn)
        bin.AddRange(CConvert.uint32_to_bytes_le(Me.m_dbHeader.numDatasets))
        bin.AddRange(Me.m_dbHeader.dbName)
        bin.AddRange(Me.m_dbHeader.reserve)
        Return bin.ToArray
    End Function

    ''' <summary>
    ''' Is the byte array saved in the DMA register ok (correct CRC16) ?
    ''' </summary>
    ''' <returns>True, if the CRC is correct.</returns>
    ''' <remarks></remarks>
    Public Function isCrcOk() As Boolean
        ' Serializes the current fields together with the stored crc16 and checks them, so this is
        ' true only when crc16 matches the data, as for a header received with its checksum.
        Dim bin() As Byte = Me.get_header_as_byte_array()
        Return isCrc16RightOk(bin)
    End Function

    ''' <summary>
    ''' Register a field with the given data in the database header
    ''' </summary>
    ''' <param name="fieldIndex">The field index (zero based).</param>
    ''' <param name="fieldType">The field type.</param>
    ''' <param name="flags8">The field flags.</param>
    ''' <param name="fieldLen">The field length.</param>
    ''' <remarks></remarks>
    Public Sub registerFieldDefinition(ByVal fieldIndex As Integer, ByVal fieldType As Byte, ByVal flags8 As Byte, _
                                       ByVal fieldLen As Byte)
        ' Writes straight into the 50-entry arrays, so fieldIndex must lie in 0 to 49.
        Me.m_dbHeader.fieldTypes(fieldIndex) = fieldType
        Me.m_dbHeader.fieldFlags(fieldIndex) = flags8
        Me.m_dbHeader.fieldSizes(fieldIndex) = fieldLen
        ' The first type 21 column becomes the ALERTNO field and the first type 9 column the VID
        ' field, stored one-based so that 0 means none: a column at index 3 is stored as 4, and
        ' later columns of the same type do not replace it.
        Select Case fieldType
            Case CDb.FIELDTYPES.DBFTYP_ALERTNO
                If Me.m_dbHeader.fieldNumber_ALERTNO = 0 Then Me.m_dbHeader.fieldNumber_ALERTNO = fieldIndex + 1
            Case CDb.FIELDTYPES.DBFTYP_VID
                If Me.m_dbHeader.fieldNumber_VID = 0 Then Me.m_dbHeader.fieldNumber_VID = fieldIndex + 1
        End Select
        ' Recomputed on every registration, so columns may be registered in any order; the layout
        ' is complete only after the last missing size has been filled.
        Me.updateDbHeader()
    End Sub
    ''' <summary>
    ''' Update the database header
    ''' </summary>
    ''' <returns>True, if successfully.</returns>
    ''' <remarks></remarks>
    Private Function updateDbHeader() As Boolean
        ' Each record starts with 2 bytes, and each column takes its size plus 3 bytes, the CRC
        ' pair and flag byte that CDbFieldInRecord writes; sizes 8 and 2 give offsets 2 and 13 and
        ' a record length of 18.
        Dim idx As Integer, offsetTotal As Integer = 2
        For idx = 0 To Me.m_dbHeader.numFields - 1
            ' A column with size 0 ends the pass early: offsets before it are already updated, but
            ' record length, max datasets and status keep their previous values and False is
            ' returned.
            If Me.m_dbHeader.fieldSizes(idx) < 1 Then Return False
            Me.m_dbHeader.fieldOffsets(idx) = offsetTotal
            offsetTotal += (Me.m_dbHeader.fieldSizes(idx) + 3)
        Next idx
        Me.m_dbHeader.recordLen = offsetTotal
        ' The maximum dataset count is always set to 10000 here.
        Me.m_dbHeader.maxDatasets = CDb.MAX_DATASETS_in_DB
        ' Assigning replaces the whole status byte, so a headerSaved bit set earlier is cleared.
        Me.m_dbHeader.db_header_status_flags_t = dbHeaderStatusFlags.allFieldsDefined
        Return True
    End Function

End Class
