Option Explicit On 

Imports System.Data
Imports System.IO
Imports System.Xml

''' <summary>
''' Records parameter values row by row in one table named TABLENAME, with one column per parameter
''' named by its ParamHash. The table exists only after the first AddParameter. Until then, the
''' methods that index Tables(TABLENAME) fail, because that lookup returns Nothing.
''' </summary>
Public Class DataStore
    Const TABLENAME As String = "table0"

    Private mDataSet As DataSet
    Private mRow As DataRow
    Private mDataSetName As String

    '-------------------------------------------------------------------------------
    ' Description:
    '       Default constructor
    '
    ' Parameters: 
    ' Returns: none
    ' Globals: 
    ' Comments: 
    '-------------------------------------------------------------------------------
    Public Sub New()
        InternalNew("defaultDataSetName")
    End Sub

    '-------------------------------------------------------------------------------
    ' Description:
    '       Default destructor
    '
    ' Parameters: 
    ' Returns: none
    ' Globals: 
    ' Comments: 
    '-------------------------------------------------------------------------------
    Protected Overrides Sub Finalize()
        Try
            mDataSet.Dispose()
        Finally
            MyBase.Finalize()
        End Try
    End Sub

    '-------------------------------------------------------------------------------
    ' Description:
    '       Overloaded constructor
    '
    ' Parameters: Dataset Name
    ' Returns: none
    ' Globals: 
    ' Comments: 
    '-------------------------------------------------------------------------------
    Public Sub New(ByVal DataSetName As String)
        InternalNew(DataSetName)
    End Sub


    '-------------------------------------------------------------------------------
    ' Description:
    '       Internal constructor
    '
    ' Parameters: Dataset Name
    ' Returns: none
    ' Globals: 
    ' Comments: 
    '-------------------------------------------------------------------------------
    Private Sub InternalNew(ByVal DataSetName As String)
        mDataSetName = DataSetName
        mDataSet = New DataSet(DataSetName)
    End Sub

    '-------------------------------------------------------------------------------
    ' Description:
    '       Adds a parameter to the dataset.   This function should be called prior
    '       to creation of the first row.   
    '
    ' Parameters: Parameter - parameter to add as a column
    ' Returns: none
    ' Globals: 
    ' Comments: TABLENAME is assumed for all store operations
    '-------------------------------------------------------------------------------
    Public Sub AddParameter(ByVal Param As Parameter)
        If (mDataSet.Tables.Count = 0) Then
            mDataSet.Tables.Add(TABLENAME)
        End If

        ' The column type comes from Type.GetType on DataTypeString and the column name is the
        ' hash. Adding a second parameter with the same hash throws DuplicateNameException.
        Dim DataColumn As New System.Data.DataColumn(Param.ParamHash, System.Type.GetType(Param.DataTypeString))
        mDataSet.Tables(TABLENAME).Columns.Add(DataColumn)
    End Sub

    '-------------------------------------------------------------------------------
    ' Description:
    '       Deletes a parameter to the dataset.   The action is taken after the
    '       first addition of a row
    '
    ' Parameters: Parameter to be deleted
    ' Returns: none
    ' Globals: 
    ' Comments:
    '-------------------------------------------------------------------------------
    Public Sub DeleteParameter(ByVal Param As Parameter)
        Dim location As Integer
        ' IndexOf returns -1 when no column has this hash, and RemoveAt then throws.
        location = mDataSet.Tables(TABLENAME).Columns.IndexOf(Param.ParamHash)
        mDataSet.Tables(TABLENAME).Columns.RemoveAt(location)
    End Sub

    '-------------------------------------------------------------------------------
    ' Description:
    '       Creates a new row to fill with parameters.   
    '
    ' Parameters: 
    ' Returns: none
    ' Globals: 
    ' Comments:
    '-------------------------------------------------------------------------------
    Public Sub CreateNewRow()
        ' The row takes the columns that exist now and stays detached until CommitDataRow; columns
        ' left unset hold DBNull.
        mRow = mDataSet.Tables(TABLENAME).NewRow()
    End Sub


    '-------------------------------------------------------------------------------
    ' Description:
    '       Adds the actual value from a parameter to its respective column.
    '
    ' Parameters: Parameter - Parameter whose value is set in the current row
    ' Returns: none
    ' Globals: 
    ' Comments: The row must be instantiated before calling this routine.  It is
    '           up to the caller to call CommitDataRow if he wishes to save it.
    '-------------------------------------------------------------------------------
    Public Sub SetValue(ByVal Param As Parameter)
        ' CreateNewRow must be called first, because mRow is Nothing until then.
        mRow(Param.ParamHash) = Param.Value
    End Sub

    '-------------------------------------------------------------------------------
    ' Description:
    '       Gets the value of a particular parameter at a specific row location
    '
    ' Parameters: Parameter - parameter to retrieve
    '             Location - row location
    ' Returns: The value in the dataset
    ' Globals: 
    ' Comments: For the given parameter location.  Note that the row is zero index
    '           based.
    '-------------------------------------------------------------------------------
    Public Function GetValue(ByVal Param As Parameter, ByVal Location As Integer) As Object
        Dim dataRow As DataRow
        dataRow = mDataSet.Tables(TABLENAME).Rows(Location)
        ' A column never set in that row returns DBNull rather than the parameter's own null
        ' value.
        Return dataRow(Param.ParamHash)
    End Function

    '-------------------------------------------------------------------------------
    ' Description:
    '       Commits the current row information to the dataset
    '
    ' Parameters: 
    ' Returns: none
    ' Globals: 
    ' Comments: AcceptChanges called automatically to the table and dataset
    '-------------------------------------------------------------------------------
    Public Sub CommitDataRow()
        ' Adding the same row twice throws, so CreateNewRow must run between commits. mRow still
        ' refers to the committed row afterwards, so a SetValue without a new row changes a stored
        ' reading.
        mDataSet.Tables(TABLENAME).Rows.Add(mRow)
        ' Marks every row Unchanged.
        mDataSet.AcceptChanges()
    End Sub

    '-------------------------------------------------------------------------------
    ' Description:
    '       Rehashes the parameters used by the data set using new hash values.   
    '
    ' Parameters: 
    ' Returns: none
    ' Globals: 
    ' Comments:
    '-------------------------------------------------------------------------------
    Public Sub RehashParameters(ByVal ParamSet As ParameterSet)
        Dim oldHash, newHash As String
        Dim p As Parameter
        Dim i As Integer

        ' Gets the old and new hash value of teach column
        For Each dataColumn As DataColumn In mDataSet.Tables(TABLENAME).Columns
            oldHash = dataColumn.ColumnName
            newHash = Parameter.GetNextHash()
            dataColumn.ColumnName = newHash

            ' Find this in the parameter list and change its hash to the new value
            For i = 0 To ParamSet.NumberOfParameters - 1
                p = ParamSet.GetParameter(i)
                If (p.ParamHash = oldHash) Then
                    p.ParamHash = newHash
                    Exit For
                End If
            Next
        Next

    End Sub

    '-------------------------------------------------------------------------------
    ' Description:
    '       Writes the content of the dataset together with its schema to an XML
    '       text writer
    '
    ' Parameters: textWriter - the XML text writer to write to
    ' Returns: none
    ' Globals: 
    ' Comments:
    '-------------------------------------------------------------------------------
    Public Sub WriteToXML(ByVal textWriter As Xml.XmlTextWriter)
        ' The inline schema keeps the column types so that ReadFromXML can restore them.
        mDataSet.WriteXml(textWriter, XmlWriteMode.WriteSchema)
    End Sub

    '-------------------------------------------------------------------------------
    ' Description:
    '       Populates the contents of the dataset/datatable from an XML schema
    '
    ' Parameters: textReader - XML text reader holding the schema and data
    ' Returns: none
    ' Globals: 
    ' Comments:
    '-------------------------------------------------------------------------------
    Public Sub ReadFromXML(ByVal textReader As Xml.XmlTextReader)
        ' The other methods find the data only if the XML holds a table named TABLENAME.
        mDataSet.ReadXml(textReader, XmlReadMode.ReadSchema)
    End Sub

    '-------------------------------------------------------------------------------
    ' Description:
    '       Gets/sets the name of the dataset.  
    '
    ' Parameters: Dataset name
    ' Returns: name of the dataset
    ' Globals: 
    ' Comments: Name change only affects the schema
    '-------------------------------------------------------------------------------
    Public Property DataSetName() As String
        Get
            Return mDataSet.DataSetName
        End Get

        Set(ByVal Value As String)
            ' The new name becomes the root element of the next WriteToXML output.
            mDataSet.DataSetName = Value
        End Set
    End Property

    '-------------------------------------------------------------------------------
    ' Description:
    '        Gets the total number of rows in the dataset
    '
    ' Parameters: none
    ' Returns: number of rows in dataset
    ' Globals: 
    ' Comments: Returns 0 if no rows and no tables exist.  Results in undefined
    '           behaviour if the table is not the appropriate size.
    '-------------------------------------------------------------------------------
    Public ReadOnly Property NumReadings() As Integer
        Get
            ' Covers the state before the first AddParameter, when no table exists yet.
            If (mDataSet.Tables.Count = 0) Then
                Return 0
            End If
            Return mDataSet.Tables(TABLENAME).Rows.Count
        End Get
    End Property
End Class
