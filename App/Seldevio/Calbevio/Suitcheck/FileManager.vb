Imports System.IO
Imports System.Xml
Imports System.Security.Cryptography
Imports System.Runtime.InteropServices

Namespace Seldevio.Calbevio.Suitcheck
  ''' <summary>
  ''' Handles the saving and loading of test files from and to disk.
  ''' The class is initialised in a specific test file type.  This
  ''' identifier is written in the file header in order to identify
  ''' the file type.
  ''' </summary>
  Public Class FileManager
    ''' <summary>
    ''' Raised with this manager and a whole percentage. Every read and write reports 0 at its start
    ''' and end and 10 and 90 around an XML data store. Binary transfers report one step per row
    ''' between 10 and 100.
    ''' </summary>
    Public Event adviseFileProgress As FileProgressHandler

    ''' <summary>
    ''' Selects whether rows go in a DataStore element or as a Rows count followed by a binary
    ''' block. ReadXML rejects whichever store element does not match this value, so a caller must
    ''' set DataFormat to the file's format before calling ReadData.
    ''' </summary>
    Private mDataFormat As DataFormats = DataFormats.XMLText
    ''' <summary>
    ''' Root element name of the file type. It is also the first text fed into the checksum.
    ''' </summary>
    Private mFileHeaderString As String
    ''' <summary>
    ''' Custom strings keyed by element name. Because the list is sorted, both the written order and
    ''' the hashed order follow the keys, not the order in which strings were added.
    ''' </summary>
    Private mHeaderStrings As System.Collections.SortedList
    Private mParameterSet As ParameterSet
    Private mCreationDate As DateTime
    Private mModifiedDate As DateTime
    Private mFileVersion As Integer
    ''' <summary>
    ''' Fixed en-US culture, so dates and data values turn into the same text on any machine. Both
    ''' the written file and the checksum depend on that text.
    ''' </summary>
    Private mCultureInfo As IFormatProvider = New System.Globalization.CultureInfo("en-US", True)
    Private mXMLReader As XmlTextReader
    Private mFileStream As Stream
    Private mDataStore As Suitcheck.DataStore
    ''' <summary>
    ''' Text of the HashString element as read from the file. CheckHash compares it against a hash
    ''' recomputed from the loaded state.
    ''' </summary>
    Private mFileChecksum As String
    Private mHashService As MD5 = System.Security.Cryptography.MD5.Create()
    ''' <summary>
    ''' Row count taken from the Rows element. Only ReadBinaryDataStore sets it, and ReadXML reads
    ''' the binary block only when it is above zero.
    ''' </summary>
    Private mNumReadings As Integer

#Region "Publish Events"
    'Publish the progress as a percentage
    Private Sub RaiseProgress(ByVal percentage As Integer)
      RaiseEvent adviseFileProgress(Me, percentage)
    End Sub
    ''' <summary>
    ''' Fix truncates toward zero, so 54.9 is reported as 54.
    ''' </summary>
    Private Sub RaiseProgress(ByVal percentage As Single)
      RaiseEvent adviseFileProgress(Me, CInt(Fix(percentage)))
    End Sub
#End Region

#Region "File Headers"
    ''' <summary>
    ''' Construct a file manager identified by the FileHeader string.
    ''' </summary>
    Public Sub New(ByVal FileHeaderString As String)
      ClearProperties()
      ' The header string becomes an XML element name, so it may not hold spaces. Custom string
      ' names get the same check for the same reason.
      If FileHeaderString.IndexOf(" ") > -1 Then
        Throw New ArgumentException("FileHeaderString contains spaces - not allowed in File Header string")
      End If
      mFileHeaderString = FileHeaderString
    End Sub

    ''' <summary>
    ''' Puts the sentinels back: MinValue dates and version, no parameter set or store, and an empty
    ''' string list. WriteXML reads a MinValue creation date as never set and stamps the current
    ''' time.
    ''' </summary>
    Private Sub ClearProperties()
      mParameterSet = Nothing
      mDataStore = Nothing
      mFileVersion = Integer.MinValue
      mCreationDate = DateTime.MinValue
      mModifiedDate = DateTime.MinValue
      mHeaderStrings = New SortedList
    End Sub
#End Region

#Region "File Input"
    ''' <summary>
    ''' Opens the file for shared reading, parses the XML and any binary block, checks the checksum,
    ''' then rebinds the store. Any exception is shown in a message box and gives False. The stream
    ''' is closed in every case.
    ''' </summary>
    Public Function ReadData(ByVal FileName As String) As Boolean
      Try
        RaiseProgress(0)
        ClearProperties()

        mFileStream = File.Open(FileName, FileMode.Open, FileAccess.Read, FileShare.Read)
        mXMLReader = New System.Xml.XmlTextReader(mFileStream)

        ' For binary files this call also reads the rows that follow the XML, from the same
        ' stream.
        ReadXML(FileName)
        ' The checksum covers the data values too, so it can only be checked once every row is
        ' loaded.
        If Not CheckHash() Then Throw New ApplicationException("The file has been modified - The header checksum does not match the calculated hash.")

        If Not mDataStore Is Nothing Then
          ' This runs only after the checksum passes, so the store is bound to the parameter set
          ' that was just read.
          mDataStore.RehashParameters(mParameterSet)
        End If

        Return (True)
      Catch excp As Exception
        MessageBox.Show(excp.Message)
        Return (False)
      Finally
        ' Progress goes back to 0 whether the load succeeded or failed.
        RaiseProgress(0)
        mXMLReader = Nothing
        If Not mFileStream Is Nothing Then
          mFileStream.Close()
        End If
      End Try
    End Function

    Private Sub ReadXML(ByVal FileName As String)
      Dim done As Boolean

      'Init the table
      mHeaderStrings.Clear()
      mCreationDate = DateTime.MinValue
      mModifiedDate = DateTime.MinValue
      mFileVersion = Integer.MinValue

      'Read the file
      done = mXMLReader.Read()
      done = mXMLReader.Read()
      done = mXMLReader.Read()

      ' A file written under another header string stops here.
      If mXMLReader.LocalName <> mFileHeaderString Then
        Throw New FileLoadException("Incorrect file type", FileName)
      End If

      'Get the XML as an object
      done = True
      ' Walks the nodes one at a time. Whitespace nodes have an empty LocalName and match no case.
      ' The loop ends at the closing root tag or at the end of input, so the reader never parses
      ' the binary bytes that follow the root.
      Do While done
        done = mXMLReader.Read()
        Select Case mXMLReader.LocalName

          Case "FileHash"
            If mXMLReader.IsStartElement("FileHash") Then
              ReadFileHeaders(mXMLReader)
            End If

          Case "FileStrings"
            If mXMLReader.IsStartElement("FileStrings") Then
              ReadHashHeaders(mXMLReader)
            End If

          Case "DataStore"
            If mXMLReader.IsStartElement("DataStore") Then
              ' A DataStore element is accepted only when the manager is set to the XML text
              ' format.
              If mDataFormat = DataFormats.XMLText Then
                ReadDataStore(mXMLReader)
              Else
                Throw New ApplicationException("XML Setup info defined after binary data")
              End If
            End If

          Case "BinaryDataStore"
            If mXMLReader.IsStartElement("BinaryDataStore") Then
              If mDataFormat = DataFormats.Binary Then
                ReadBinaryDataStore(mXMLReader)
              Else
                Throw New ApplicationException("XML Data store info defined after binary information")
              End If
            End If

          Case mFileHeaderString
            done = False
        End Select
      Loop

      'Special case for binary data
      If mDataFormat = DataFormats.Binary And mNumReadings > 0 Then
        ReadBinaryData()
      End If
    End Sub

    ''' <summary>
    ''' Moves onto the text node inside HashString and keeps its value.
    ''' </summary>
    Private Sub ReadFileChecksum(ByVal XMLReader As XmlTextReader)
      XMLReader.Read()
      mFileChecksum = XMLReader.Value
    End Sub

    ''' <summary>
    ''' The FileHash start tag was consumed before this call, so the first FileHash name seen here
    ''' is its end tag, which stops the loop.
    ''' </summary>
    Private Sub ReadFileHeaders(ByVal XMLReader As XmlTextReader)
      Dim done As Boolean = True
      Dim s(0) As String
      ' The escaped slash is a literal slash, so the culture's date separator plays no part. The
      ' day comes before the month, matching the format WriteXML uses.
      s(0) = "dd\/MM\/yyyy HH:mm:ss"
      Do While done
        XMLReader.Read()
        Select Case XMLReader.LocalName
          Case "FileHash"
            done = False
          Case "HashString"
            If XMLReader.IsStartElement("HashString") Then
              ReadFileChecksum(XMLReader)
            End If
          Case "CreationDate"
            If XMLReader.IsStartElement("CreationDate") Then
              XMLReader.Read()
              mCreationDate = DateTime.ParseExact(XMLReader.Value, s, mCultureInfo, System.Globalization.DateTimeStyles.AllowWhiteSpaces)
            End If
          Case "ModifiedDate"
            If XMLReader.IsStartElement("ModifiedDate") Then
              XMLReader.Read()
              mModifiedDate = DateTime.ParseExact(XMLReader.Value, s, mCultureInfo, System.Globalization.DateTimeStyles.AllowWhiteSpaces)
            End If
          Case "FileVersion"
            If XMLReader.IsStartElement("FileVersion") Then
              XMLReader.Read()
              ' The version is the integer text written from mFileVersion.
              mFileVersion = Integer.Parse(XMLReader.Value)
            End If
        End Select
      Loop
    End Sub

    ''' <summary>
    ''' Reads the FileStrings section until its end tag. A ParameterSet element inside the section
    ''' is handed on. Any other element becomes a custom string.
    ''' </summary>
    Private Sub ReadHashHeaders(ByVal XMLReader As XmlTextReader)
      Dim done As Boolean = True
      Dim key As String

      Do While done
        XMLReader.Read()
        Select Case XMLReader.LocalName
          ' Whitespace nodes have no local name.
          Case ""
            ' Do nothing
          Case "FileStrings"
            done = False
          Case "ParameterSet"
            If XMLReader.IsStartElement("ParameterSet") Then
              ' The set is created only when the element is present. Otherwise it stays Nothing
              ' from ClearProperties.
              mParameterSet = New ParameterSet("")
              ReadParameters(XMLReader)
            End If
          Case Else
            ' When a name appears twice, the first value is kept. ReadElementString consumes the
            ' element through its end tag.
            If Not mHeaderStrings.Contains(XMLReader.LocalName) Then
              key = XMLReader.LocalName
              mHeaderStrings.Add(key, XMLReader.ReadElementString())
            End If
        End Select
      Loop
    End Sub

    ''' <summary>
    ''' Hands every node before the ParameterSet end tag to the serializer, which reads one
    ''' Parameter element per call.
    ''' </summary>
    Private Sub ReadParameters(ByVal XMLReader As XmlTextReader)
      Dim done As Boolean = True
      Dim p As Parameter
      Dim ser As Xml.Serialization.XmlSerializer

      'Serialiser object
      ser = New Xml.Serialization.XmlSerializer(GetType(Parameter))

      Do While done
        XMLReader.Read()
        Dim name As String = XMLReader.LocalName
        Select Case name
          Case "ParameterSet"
            done = False
          Case Else
            'Read each parameter
            p = CType(ser.Deserialize(XMLReader), Parameter)
            'Init the value
            p.Value = GetInitialValue(p)
            mParameterSet.AddParameter(p)
        End Select
      Loop
    End Sub

    ''' <summary>
    ''' Returns the empty value for a data type: NaN for Single, MinValue for Int32 and Int64, and
    ''' an empty string for String. Any other type leaves val as Nothing and throws.
    ''' </summary>
    Private Function GetInitialValue(ByVal param As Parameter) As Object
      Dim val As Object = Nothing
      If param.DataType = Parameter.DataTypes.Single Then val = System.Single.NaN
      If param.DataType = Parameter.DataTypes.Int32 Then val = Integer.MinValue
      If param.DataType = Parameter.DataTypes.Int64 Then val = Long.MinValue
      If param.DataType = Parameter.DataTypes.String Then val = ""
      If val Is Nothing Then
        Throw New Exception("Parameter must be one of the standard data types - Float Single, Int32, Int64, String!")
      End If
      Return val
    End Function

    ''' <summary>
    ''' Steps past the DataStore start tag and lets a new store read its own content. Any earlier
    ''' store is dropped.
    ''' </summary>
    Private Sub ReadDataStore(ByVal XMLReader As XmlTextReader)
      RaiseProgress(10)
      XMLReader.Read()
      mDataStore = Nothing
      mDataStore = New DataStore
      mDataStore.ReadFromXML(XMLReader)
      RaiseProgress(90)
    End Sub

    ''' <summary>
    ''' Three reads take the whitespace, the Rows start tag and its text, so Value holds the row
    ''' count. The layout is the one WriteDataRowCount writes.
    ''' </summary>
    Private Sub ReadBinaryDataStore(ByVal XMLReader As XmlTextReader)
      Dim i As Integer

      XMLReader.Read()
      XMLReader.Read()
      XMLReader.Read()
      mNumReadings = Integer.Parse(XMLReader.Value)
      mDataStore = Nothing
      mDataStore = New DataStore
      ' One store column per parameter. The ParameterSet inside FileStrings must already have been
      ' read.
      For i = 0 To mParameterSet.NumberOfParameters - 1
        mDataStore.AddParameter(mParameterSet.GetParameter(i))
      Next
      ' Steps past the end of Rows.
      XMLReader.Read()
      XMLReader.Read()
    End Sub

    ''' <summary>
    ''' Reads mNumReadings rows of values, written row by row in parameter order, from the block at
    ''' the end of the file.
    ''' </summary>
    Private Sub ReadBinaryData()
      Dim t As Parameter
      Dim BinReader As BinaryReader = Nothing
      Dim i As Integer
      Dim j As Integer
      Dim k As Integer

      'Move the stream to the binary data
      RaiseProgress(10)
      Dim byteCount As Integer = GetRowByteCount()
      ' A block larger than the file means the count or the parameters do not fit the file.
      If byteCount > mFileStream.Length Then
        Throw New ApplicationException("The file has ben modified - The data block is reporting to be larger than the file.")
      End If
      ' For example, Single, Int32 and Int64 parameters take 4 + 4 + 8 = 16 bytes a row. With 100
      ' rows the block is the last 1600 bytes of the file.
      mFileStream.Seek(CLng(-byteCount), SeekOrigin.End)

      ' Read in the readings
      Dim done As Boolean
      Try
        BinReader = New BinaryReader(mFileStream)
        done = True
        ' The loop ends only when a read runs past the end of the stream and the
        ' EndOfStreamException below clears done.
        Do While done
          Try
            For i = 0 To mNumReadings - 1
              mDataStore.CreateNewRow()
              ' Row 50 of 100 reports 10 + 90 × 0.5 = 55.
              RaiseProgress(10.0! + 90.0! * (CType(i, Single) / CType(mNumReadings, Single)))
              For j = 0 To mParameterSet.NumberOfParameters - 1
                t = mParameterSet.GetParameter(j)
                ' The short type name picks the read call, so the widths and order match
                ' WriteBinaryDataStore.
                Select Case Type.GetType(t.DataTypeString).Name
                  Case "Single"
                    t.Value = BinReader.ReadSingle()
                  Case "Int32"
                    t.Value = BinReader.ReadInt32()
                  Case "Int64"
                    t.Value = BinReader.ReadInt64()
                  Case "String"
                    ' Reads the length-prefixed string that BinaryWriter.Write(String) writes.
                    t.Value = BinReader.ReadString()
                  Case Else
                    Throw New Exception("Invalid Type encountered: ")
                End Select
                ' Each column value is put into the row under construction. CommitDataRow adds the
                ' row only after every parameter is set.
                mDataStore.SetValue(t)
              Next
              mDataStore.CommitDataRow()
            Next

            'Init the data added to the parameter set
            For k = 0 To mParameterSet.NumberOfParameters - 1
              t = mParameterSet.GetParameter(k)
              t.Value = GetInitialValue(t)
            Next

          Catch ex As EndOfStreamException
            done = False
          End Try
        Loop

      Finally
        If Not BinReader Is Nothing Then
          ' Disposing the reader also closes mFileStream. The later Close in ReadData then has no
          ' further effect.
          BinReader.Dispose()
        End If
      End Try
    End Sub

    ''' <summary>
    ''' Returns the byte size of the whole binary block: the fixed width of one row times the row
    ''' count.
    ''' </summary>
    Private Function GetRowByteCount() As Integer
      Dim t As Parameter
      Dim i As Integer
      Dim f As Single = 0
      Dim ii As Integer = 0
      Dim l As Long = 0
      Dim ByteCount As Integer = 0

      For i = 0 To mParameterSet.NumberOfParameters - 1
        t = mParameterSet.GetParameter(i)
        Select Case Type.GetType(t.DataTypeString).Name
          Case "Single"
            ' The boxed Single, Int32 and Int64 give sizes of 4, 4 and 8 bytes.
            ByteCount += Marshal.SizeOf(CObj(f))
          Case "Int32"
            ByteCount += Marshal.SizeOf(CObj(ii))
          Case "Int64"
            ByteCount += Marshal.SizeOf(CObj(l))
          Case "String"
            ' Strings are written with their length in front, so a row has no fixed size: the
            ' block is all that follows the XML.
            Return CInt(mFileStream.Length - BinaryDataStart())
        End Select
      Next
      ' For example, 16 bytes a row times 250 rows returns 4000.
      Return ByteCount * mNumReadings
    End Function

    ''' <summary>
    ''' The binary block starts after the closing tag of the XML and the line end written after it.
    ''' </summary>
    Private Function BinaryDataStart() As Long
      ' Reads the whole file into memory to find where the XML ends.
      Dim bytes(CInt(mFileStream.Length) - 1) As Byte
      mFileStream.Seek(0, SeekOrigin.Begin)
      mFileStream.Read(bytes, 0, bytes.Length)
      ' One character a byte, so a character's index is its offset in the file.
      Dim text As String = System.Text.Encoding.GetEncoding("iso-8859-1").GetString(bytes)
      ' Points just past the first closing root tag. With header "Test", the tag "</Test>" is 4 +
      ' 3 characters long.
      Dim start As Integer = text.IndexOf("</" & mFileHeaderString & ">") + mFileHeaderString.Length + 3
      ' Skips the carriage return and line feed that WriteXML writes after the document.
      If start < text.Length AndAlso text(start) = ControlChars.Cr Then start += 1
      If start < text.Length AndAlso text(start) = ControlChars.Lf Then start += 1
      Return start
    End Function
#End Region

#Region "File Output"
    ''' <summary>
    ''' Save the data and test setup to disk as XML or Binary data.
    ''' </summary>
    ''' <param name="FileName">The path and file name where the data is to be
    ''' saved.</param>
    ''' <param name="FileVersion">The current file version according to
    ''' the file type.</param>
    ''' <returns>True when the file was written; an error is shown and gives False.</returns>
    Public Function WriteXML(ByVal FileName As String, ByVal FileVersion As Integer) As Boolean
      Dim FSStream As Stream = Nothing
      Dim NewCreateDate As DateTime
      Dim XMLWriter As XmlTextWriter = Nothing
      Dim ser As Xml.Serialization.XmlSerializer
      Dim i As Integer

      RaiseProgress(0)
      ' The creation date is kept when it was loaded or set, and is otherwise the current time.
      ' The modified date is always now.
      mFileVersion = FileVersion

      'get current date time
      NewCreateDate = DateTime.Now

      'if create date is empty then set it
      If mCreationDate = DateTime.MinValue Then mCreationDate = NewCreateDate
      'set last modified date which is now
      mModifiedDate = NewCreateDate

      Try
        ' FileMode.Create truncates any existing file.
        FSStream = File.Open(FileName, FileMode.Create, FileAccess.ReadWrite, FileShare.None)

        'Create a parameter serialiser
        ser = New Xml.Serialization.XmlSerializer(GetType(Parameter))

        XMLWriter = New XmlTextWriter(FSStream, System.Text.Encoding.UTF8)
        ' The indentation yields the whitespace nodes that the fixed Read counts in the reader
        ' expect.
        XMLWriter.Formatting = Xml.Formatting.Indented
        XMLWriter.WriteStartDocument()
        XMLWriter.WriteStartElement(mFileHeaderString)

        'File Hash header
        XMLWriter.WriteStartElement("FileHash")
        RaiseProgress(1)

        XMLWriter.WriteStartElement("CreationDate")
        XMLWriter.WriteString(mCreationDate.ToString("dd/MM/yyyy HH:mm:ss", mCultureInfo))
        XMLWriter.WriteEndElement()

        RaiseProgress(2)
        XMLWriter.WriteStartElement("ModifiedDate")
        XMLWriter.WriteString(mModifiedDate.ToString("dd/MM/yyyy HH:mm:ss", mCultureInfo))
        XMLWriter.WriteEndElement()

        RaiseProgress(3)
        XMLWriter.WriteStartElement("FileVersion")
        XMLWriter.WriteString(mFileVersion.ToString)
        XMLWriter.WriteEndElement()

        RaiseProgress(4)
        XMLWriter.WriteStartElement("HashString")
        ' Parameter values are reset to the sentinels that ReadParameters also assigns, so the
        ' hash made here and the one made after loading see the same values.
        If Not mParameterSet Is Nothing Then
          For i = 0 To mParameterSet.NumberOfParameters - 1
            mParameterSet.GetParameter(i).Value = GetInitialValue(mParameterSet.GetParameter(i))
          Next
        End If
        ' The hash is computed from the in-memory state before the remaining sections are written.
        ' It covers the dates, the version, the custom strings, the parameters and every data
        ' value.
        AddHashToXMLWriter(XMLWriter)
        XMLWriter.WriteEndElement()

        XMLWriter.WriteEndElement()

        'Write the module specific strings to file
        XMLWriter.WriteStartElement("FileStrings")
        Dim Key As String
        Dim Value As String
        For i = 0 To mHeaderStrings.Count - 1
          Key = DirectCast(mHeaderStrings.GetKey(i), String)
          Value = DirectCast(mHeaderStrings.GetByIndex(i), String)
          XMLWriter.WriteStartElement(Key)
          XMLWriter.WriteString(Value)
          XMLWriter.WriteEndElement()
        Next

        'Write the XML parameter set if defined
        RaiseProgress(5)
        If Not mParameterSet Is Nothing AndAlso _
               mParameterSet.NumberOfParameters <> 0 Then
          XMLWriter.WriteStartElement("ParameterSet")
          For i = 0 To mParameterSet.NumberOfParameters - 1
            ser.Serialize(XMLWriter, mParameterSet.GetParameter(i))
          Next
          XMLWriter.WriteEndElement()
        End If

        'Write the Data output
        RaiseProgress(6)
        ' This closes FileStrings, so ParameterSet sits inside it, which is where ReadHashHeaders
        ' looks for it.
        XMLWriter.WriteEndElement()
        If mDataFormat = DataFormats.XMLText Then
          WriteDataStore(XMLWriter)
        Else
          ' In binary mode the XML holds only the row count.
          WriteDataRowCount(XMLWriter)
        End If

        'End the document
        XMLWriter.WriteEndElement()
        XMLWriter.WriteEndDocument()
        ' This line end follows the closing root tag, and BinaryDataStart skips it.
        XMLWriter.WriteString(System.Environment.NewLine)

        ' The XML must reach the stream before the binary rows are appended to the same stream.
        XMLWriter.Flush()
        If mDataFormat = DataFormats.Binary Then
          If Not mDataStore Is Nothing AndAlso mDataStore.NumReadings > 0 Then
            WriteBinaryDataStore(FSStream)
          End If
        End If
        Return True

      Catch excp As Exception
        MessageBox.Show(excp.Message)
        Return False
      Finally
        If Not FSStream Is Nothing Then
          FSStream.Close()
        End If
        RaiseProgress(0)
      End Try
    End Function

    ''' <summary>
    ''' Writes nothing when there is no store, and a file without a DataStore element reads back
    ''' with no store.
    ''' </summary>
    Private Sub WriteDataStore(ByVal XMLWriter As XmlTextWriter)
      If Not mDataStore Is Nothing Then
        RaiseProgress(10)
        XMLWriter.WriteStartElement("DataStore")
        mDataStore.WriteToXML(XMLWriter)
        RaiseProgress(90)
        XMLWriter.WriteEndElement()
      End If
    End Sub

    ''' <summary>
    ''' Writes a BinaryDataStore element holding a single Rows count, the shape ReadBinaryDataStore
    ''' steps through.
    ''' </summary>
    Private Sub WriteDataRowCount(ByVal XMLWriter As XmlTextWriter)
      If Not mDataStore Is Nothing Then
        XMLWriter.WriteStartElement("BinaryDataStore")
        XMLWriter.WriteStartElement("Rows")
        XMLWriter.WriteString(mDataStore.NumReadings.ToString())
        XMLWriter.WriteEndElement()
        XMLWriter.WriteEndElement()
      End If
    End Sub

    ''' <summary>
    ''' Appends each row's values in parameter order. Strings are length-prefixed and the other
    ''' types are fixed width. DirectCast needs each stored value to be exactly its declared type.
    ''' </summary>
    Private Sub WriteBinaryDataStore(ByVal FSStream As Stream)
      Dim i As Integer
      Dim j As Integer
      Dim v As Object
      Dim t As Parameter
      Dim BinWriter As BinaryWriter

      BinWriter = New BinaryWriter(FSStream)
      Try
        'Dump all readings to the binary array
        For i = 0 To mDataStore.NumReadings - 1
          RaiseProgress(10.0! + 90.0! * (CType(i, Single) / CType(mDataStore.NumReadings, Single)))
          For j = 0 To mParameterSet.NumberOfParameters - 1
            t = mParameterSet.GetParameter(j)
            v = mDataStore.GetValue(t, i)
            Select Case Type.GetType(t.DataTypeString).Name
              Case "Single"
                BinWriter.Write(DirectCast(v, Single))
              Case "Int32"
                BinWriter.Write(DirectCast(v, Integer))
              Case "Int64"
                BinWriter.Write(DirectCast(v, Long))
              Case "String"
                BinWriter.Write(DirectCast(v, String))
              Case Else
                Throw New Exception("Invalid Type encountered: ")
            End Select
          Next
        Next
      Finally
        If Not BinWriter Is Nothing Then
          ' Disposing the writer also closes FSStream. The Close in WriteXML then has no further
          ' effect.
          BinWriter.Dispose()
        End If
      End Try
    End Sub

    Private Sub AddHashToXMLWriter(ByVal XMLWriter As XmlTextWriter)
      ' The written checksum is always the variant that keeps only hash bytes up to 127.
      XMLWriter.WriteString(CalculateHashString(True))
    End Sub

#End Region

#Region "Script String"
    ''' <summary>
    ''' The name becomes an element name and part of the checksum. SortedList.Add throws on a name
    ''' that is already present.
    ''' </summary>
    Public Sub AddCustomFileString(ByVal Name As String, ByVal Value As String)
      If Name.IndexOf(" ") > -1 Then
        Throw New ArgumentException("Name contains spaces - not allowed in File Hash string")
      End If
      mHeaderStrings.Add(Name, Value)
    End Sub

    Public Sub RemoveCustomFileString(ByVal Name As String)
      If Name.IndexOf(" ") > -1 Then
        Throw New ArgumentException("Name contains spaces - not allowed in File Hash string")
      End If
      ' Removing a name that is not present does nothing.
      mHeaderStrings.Remove(Name)
    End Sub

    Public Sub RemoveCustomFileStrings()
      mHeaderStrings.Clear()
    End Sub

    ''' <summary>
    ''' Returns an empty string when the name is absent.
    ''' </summary>
    Public Function GetCustomFileString(ByVal Name As String) As String
      Dim value As String = ""
      If Name.IndexOf(" ") > -1 Then
        Throw New ArgumentException("Name contains spaces - not allowed in File Hash string")
      End If
      If mHeaderStrings.ContainsKey(Name) Then
        value = DirectCast(mHeaderStrings.GetByIndex(mHeaderStrings.IndexOfKey(Name)), String)
      End If
      Return value
    End Function
#End Region

#Region "Filter"
    ''' <summary>
    ''' Accepts the stored checksum if it equals the full UTF-8 decoding of the hash or the variant
    ''' limited to bytes up to 127. Failing both, it drops characters above 127 from the stored text
    ''' and compares that with the limited variant. This last step rewrites mFileChecksum.
    ''' </summary>
    Private Function CheckHash() As Boolean
      If mFileChecksum = CalculateHashString(False) Then Return True
      If mFileChecksum = CalculateHashString(True) Then Return True
      Dim c() As Char = mFileChecksum.ToCharArray(0, mFileChecksum.Length)
      mFileChecksum = ""
      Dim i As Integer
      For i = 0 To c.Length - 1
        If AscW(c(i)) <= 127 Then mFileChecksum &= c(i)
      Next
      If mFileChecksum = CalculateHashString(True) Then Return True
      Return False
    End Function

    ''' <summary>
    ''' Builds one string in a fixed order: the header, the dates, the version, each custom key and
    ''' value, each parameter's text, the row count, then every value row by row. It hashes this
    ''' string with MD5 and turns the 16 bytes back into text.
    ''' </summary>
    Private Function CalculateHashString(ByVal asASCII As Boolean) As String
      Dim str As String

      str = mFileHeaderString
      str += mCreationDate.ToString("dd/MM/yyyy HH:mm:ss", mCultureInfo)
      str += mModifiedDate.ToString("dd/MM/yyyy HH:mm:ss", mCultureInfo)
      str += mFileVersion.ToString

      Dim i As Integer
      If mHeaderStrings.Count <> 0 Then
        For i = 0 To mHeaderStrings.Count - 1
          str += DirectCast(mHeaderStrings.GetKey(i), String)
          str += DirectCast(mHeaderStrings.GetByIndex(i), String)
        Next
      End If
      If Not mParameterSet Is Nothing Then
        For i = 0 To mParameterSet.NumberOfParameters - 1
          str += mParameterSet.GetParameter(i).ToString
        Next
        If Not mDataStore Is Nothing Then
          str += mDataStore.NumReadings.ToString
          Dim j As Integer
          For j = 0 To mDataStore.NumReadings - 1
            For i = 0 To mParameterSet.NumberOfParameters - 1
              ' Values are converted with the fixed culture, so decimal separators do not change
              ' the hash.
              str = str & Convert.ToString(mDataStore.GetValue(mParameterSet.GetParameter(i), j), mCultureInfo)
            Next
          Next
        End If
      End If

      ' Compute the string's MD5 hash
      Dim bytesToBeHashed As Byte() = System.Text.Encoding.UTF8.GetBytes(str)
      ' The same MD5 instance is reused for every checksum.
      Dim hashValue As Byte() = mHashService.ComputeHash(bytesToBeHashed)

      Dim j1 As Integer
      Dim i1 As Integer
      Dim newBytesToBeHashed As Byte()
      Dim k As Integer
      ' Without asASCII, all 16 bytes are decoded as UTF-8.
      If Not asASCII Then
        str = System.Text.Encoding.UTF8.GetString(hashValue)
      Else
        ' With asASCII, only bytes up to 127 are kept. If 9 of the 16 bytes qualify, the result
        ' has 9 characters.
        j1 = 0
        For i1 = 0 To hashValue.Length - 1
          If hashValue(i1) <= 127 Then j1 = j1 + 1
        Next i1
        newBytesToBeHashed = New Byte(j1 - 1) {}
        j1 = 0
        For k = 0 To hashValue.Length - 1
          If hashValue(k) <= 127 Then
            newBytesToBeHashed(j1) = hashValue(k)
            j1 = j1 + 1
          End If
        Next k
        str = System.Text.Encoding.UTF8.GetString(newBytesToBeHashed)
      End If
      Return str
    End Function

#End Region

#Region "Properties"
    ''' <summary>
    ''' XMLText puts the rows inside the XML. Binary appends them after it.
    ''' </summary>
    Public Enum DataFormats
      XMLText = 0
      Binary = 1
    End Enum

    ''' <summary>
    ''' Get or Set the format the data is output to the disk file
    ''' </summary>
    Public Property DataFormat() As DataFormats
      Get
        Return mDataFormat
      End Get
      Set(ByVal Value As DataFormats)
        mDataFormat = Value
      End Set
    End Property


    ''' <summary>
    ''' Gets or sets the date and time the file was first created.
    ''' </summary>
    Public Property CreationDate() As DateTime
      Get
        Return mCreationDate
      End Get
      Set(ByVal Value As DateTime)
        ' Setting MinValue makes the next WriteXML stamp the current time.
        mCreationDate = Value
      End Set
    End Property

    ''' <summary>
    ''' Gets the date and time of the last modification.
    ''' </summary>
    Public ReadOnly Property ModifiedDate() As DateTime
      Get
        Return mModifiedDate
      End Get
    End Property

    ''' <summary>
    ''' Gets the file version number.
    ''' </summary>
    Public ReadOnly Property FileVersion() As Integer
      Get
        Return mFileVersion
      End Get
    End Property

    ''' <summary>
    ''' Gets or Sets the data store associated with the test parameter set
    ''' properties.
    ''' </summary>
    Public Property DataStore() As DataStore
      Get
        Return mDataStore
      End Get
      Set(ByVal Value As DataStore)
        ' A binary write reads each row through the ParameterSet, so both must be set.
        mDataStore = Value
      End Set
    End Property

    ''' <summary>
    ''' Gets or Sets the XML parameter set describing test settings
    ''' </summary>
    Public Property ParameterSet() As ParameterSet
      Get
        Return mParameterSet
      End Get
      Set(ByVal Value As ParameterSet)
        ' Replacing the set changes both the columns written and the checksum input.
        mParameterSet = Value
      End Set
    End Property
#End Region

  End Class


End Namespace
