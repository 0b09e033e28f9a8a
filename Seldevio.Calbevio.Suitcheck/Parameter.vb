Option Explicit On 

Imports System.Globalization

''' <summary>
''' The sender is the Parameter whose alarm state was just re-evaluated.
''' </summary>
Public Delegate Sub ParameterChangedHandler(ByVal sender As Object)

''' <summary>
''' An ordered list of Parameter objects addressed by zero-based position. There is no check for
''' Nothing or duplicates, so the same Parameter can be added twice.
''' </summary>
<System.Xml.Serialization.XmlRootAttribute("ParameterSet")> _
Public Class ParameterSet

    ' Private data members
    <System.Xml.Serialization.XmlArrayItem("Parameter", GetType(Parameter)), _
    System.Xml.Serialization.XmlArray("Parameters")> _
    Private mParameters As ArrayList

    <System.Xml.Serialization.XmlElement("paramSetName")> _
    Private mParamSetName As String
    <System.Xml.Serialization.XmlAttribute("tag")> _
    Private mTag As Object

    '-------------------------------------------------------------------------------
    ' Description:
    '        Default constructor.  Parameter set name default is set to empty string
    '
    ' Parameters:
    ' Returns:
    ' Globals:
    ' Comments:
    '        Overloaded constructor
    '-------------------------------------------------------------------------------
    Public Sub New()
        InternalNew("")
    End Sub

    '-------------------------------------------------------------------------------
    ' Description:
    '        Overloaded constructor.   Initializes variables
    '
    ' Parameters: ParamSetName - parameter set name
    ' Returns:
    ' Globals:
    ' Comments:
    '-------------------------------------------------------------------------------
    Public Sub New(ByVal ParamSetName As String)
        InternalNew(ParamSetName)
    End Sub

    '-------------------------------------------------------------------------------
    ' Description:
    '        Private constructor.   Initializes variables
    '
    ' Parameters: ParamSetName - parameter set name
    ' Returns:
    ' Globals:
    ' Comments:
    '-------------------------------------------------------------------------------
    Private Sub InternalNew(ByVal ParamSetName As String)
        ' The list starts empty and is never replaced, so mParameters is never Nothing after
        ' construction.
        mParameters = New ArrayList
        mParamSetName = ParamSetName
        mTag = Nothing
    End Sub

    '-------------------------------------------------------------------------------
    ' Description:
    '        Property to get/set the parameter set name
    '
    ' Parameters:
    ' Returns:
    ' Globals:
    ' Comments:
    '-------------------------------------------------------------------------------
    Public Property ParamSetName() As String
        Get
            Return mParamSetName
        End Get
        Set(ByVal Value As String)
            mParamSetName = Value
        End Set
    End Property

    '-------------------------------------------------------------------------------
    ' Description:
    '        Returns the number of parameters in the list
    '
    ' Parameters:
    ' Returns: 
    ' Globals:
    ' Comments:
    '-------------------------------------------------------------------------------
    Public ReadOnly Property NumberOfParameters() As Integer
        Get
            Return mParameters.Count
        End Get
    End Property

    '-------------------------------------------------------------------------------
    ' Description:
    '        Return or assign the tag value to the parameter set
    '
    ' Parameters: 
    ' Returns: 
    ' Globals:
    ' Comments:
    '-------------------------------------------------------------------------------
    Public Property Tag() As Object
        Get
            Return mTag
        End Get
        Set(ByVal Value As Object)
            mTag = Value
        End Set
    End Property

    '-------------------------------------------------------------------------------
    ' Description:
    '        Get the parameter at a particular location in the list
    '
    ' Parameters: Location - zero based location to retrieve from list
    ' Returns: The parameter object that is requested
    ' Globals:
    ' Comments:
    '-------------------------------------------------------------------------------
    Public Function GetParameter(ByVal Location As Integer) As Parameter
        ' Throws ArgumentOutOfRangeException when Location is outside 0 to NumberOfParameters - 1.
        Return CType(mParameters.Item(Location), Parameter)
    End Function

    '-------------------------------------------------------------------------------
    ' Description:
    '        Removes all items in the list
    '
    ' Parameters: 
    ' Returns: 
    ' Globals:
    ' Comments:
    '-------------------------------------------------------------------------------
    Public Sub Clear()
        mParameters.Clear()
    End Sub

    '-------------------------------------------------------------------------------
    ' Description:
    '        Adds a parameter at the end of the list
    '
    ' Parameters: Param - the parameter to add to the end of the list
    ' Returns: 
    ' Globals:
    ' Comments:
    '-------------------------------------------------------------------------------
    Public Sub AddParameter(ByVal Param As Parameter)
        mParameters.Add(Param)
    End Sub

    '-------------------------------------------------------------------------------
    ' Description:
    '        Inserts a parameter at a particular location in the list
    '
    ' Parameters: Location - A zero based location to insert the parameter
    '             Param - Object to insert
    ' Returns: 
    ' Globals:
    ' Comments:
    '-------------------------------------------------------------------------------
    Public Sub InsertParameter(ByVal Location As Integer, ByVal Param As Parameter)
        ' Location may equal NumberOfParameters, which appends; the items from Location onward
        ' move up by one.
        mParameters.Insert(Location, Param)
    End Sub

    '-------------------------------------------------------------------------------
    ' Description:
    '         Removes a particular item from the list based on the location
    '
    ' Parameters: Location in the list
    ' Returns: 
    ' Globals:
    ' Comments:
    '-------------------------------------------------------------------------------
    Public Sub RemoveParameter(ByVal Location As Integer)
        ' Later items move down by one, so positions taken before the removal no longer match.
        mParameters.RemoveAt(Location)
    End Sub
End Class

''' <summary>
''' A single named measurement setting. Value, limits and thresholds are held as Object and must be
''' boxed as the exact type chosen by DataType; every setter that checks them also raises
''' adviseParameterChanged.
''' </summary>
<System.Xml.Serialization.XmlRootAttribute("Parameter")> _
Public Class Parameter
    ' Public event definitions
    Public Event adviseParameterChanged As ParameterChangedHandler
    Public Enum DataTypes
        [Single] = 0
        Int32 = 1
        Int64 = 2
        [String] = 3
    End Enum

    ' Private data members
    <Xml.Serialization.XmlIgnoreAttribute()> Private mCultureInfo As IFormatProvider

    <System.Xml.Serialization.XmlAttributeAttribute("paramHash")> _
    Private mParamHash As String
    <System.Xml.Serialization.XmlAttributeAttribute("paramLongName")> _
    Private mLongName As String
    <System.Xml.Serialization.XmlAttributeAttribute("paramShortName")> _
    Private mShortName As String
    <System.Xml.Serialization.XmlAttributeAttribute("paramUnits")> _
    Private mUnits As String
    <System.Xml.Serialization.XmlAttributeAttribute("decimalPlaces")> _
    Private mDecimalPlaces As Integer
    <System.Xml.Serialization.XmlAttributeAttribute("alarmActive")> _
    Private mAlarmActive As Boolean
    <System.Xml.Serialization.XmlAttributeAttribute("alarmAllowed")> _
    Private mAlarmAllowed As Boolean
    <System.Xml.Serialization.XmlAttributeAttribute("alarmCancelled")> _
    Private mAlarmCancelled As Boolean
    <System.Xml.Serialization.XmlAttributeAttribute("dataTypeString")> _
    Private mDataTypeString As String
    <System.Xml.Serialization.XmlAttributeAttribute("tag")> _
    Private mTag As Object
    ''' <summary>
    ''' Shared by all instances and never reset; it only increases, both here in the constructor and
    ''' in GetNextHash.
    ''' </summary>
    <Xml.Serialization.XmlIgnoreAttribute()> Private Shared mCounter As Integer

    ' DataType-dependent bits
    <System.Xml.Serialization.XmlAttributeAttribute("paramValue")> _
    Private mValue As Object
    <System.Xml.Serialization.XmlAttributeAttribute("paramMaxValue")> _
    Private mMaxValue As Object
    <System.Xml.Serialization.XmlAttributeAttribute("paramMinValue")> _
    Private mMinValue As Object
    <System.Xml.Serialization.XmlAttributeAttribute("alarmHigh")> _
    Private mAlarmHigh As Object
    <System.Xml.Serialization.XmlAttributeAttribute("alarmLow")> _
    Private mAlarmLow As Object
    <System.Xml.Serialization.XmlAttributeAttribute("dataType")> _
    Private mDataType As DataTypes

    <System.Xml.Serialization.XmlAttributeAttribute("nullString")> _
    Private mNullString As String

    '-------------------------------------------------------------------------------
    ' Description:
    '        Default constructor
    '
    ' Parameters:
    ' Returns: None
    ' Globals: 
    ' Comments: Calls overloaded constructor with defaults
    '-------------------------------------------------------------------------------
    Public Sub New()
        InternalNew("", DataTypes.Single)
    End Sub

    '-------------------------------------------------------------------------------
    ' Description:
    '        Overloaded constructor.
    '
    ' Parameters: LongName - the full name of the parameter
    '             DataType - the data type of the parameter
    ' Returns: None
    ' Globals: 
    ' Comments:
    '-------------------------------------------------------------------------------
    Public Sub New(ByVal LongName As String, ByVal DataType As DataTypes)
        InternalNew(LongName, DataType)
    End Sub

    '-------------------------------------------------------------------------------
    ' Description:
    '        Private constructor.  Initializes variables.
    '
    ' Parameters: LongName - the full name of the parameter
    '             DataType - the data type of the parameter
    ' Returns: None
    ' Globals: 
    ' Comments: Sets defaults for most parameters
    '-------------------------------------------------------------------------------
    Private Sub InternalNew(ByVal LongName As String, ByVal DataType As DataTypes)

        ' The CultureInfo constructor throws for an unknown culture name, so every constructor
        ' depends on CultureName decoding to a valid culture.
        mCultureInfo = New System.Globalization.CultureInfo(EncodedLiterals.CultureName, True)
        ' Runs before the defaults below. It sets mDataType and the value, limit and threshold
        ' defaults, which the assignments below leave untouched.
        SetParamDataType(DataType)

        ' Assign all of the defaults
        mCounter = mCounter + 1
        mNullString = ""
        mParamHash = mCounter.ToString
        mLongName = LongName
        mShortName = ""
        mUnits = ""
        mDecimalPlaces = 0
        mAlarmActive = False
        mAlarmAllowed = False
        mAlarmCancelled = False
        mTag = Nothing
    End Sub

    '-------------------------------------------------------------------------------
    ' Description:
    '        Sets the datatypes of the min, max, value, alarmHi, and alarmLo variables
    '        Initializes these variables to defaults
    '
    ' Parameters: DataType to set
    ' Returns: none
    ' Globals: 
    ' Comments: Also initializes the DataTypeString variable based on datatype
    '-------------------------------------------------------------------------------
    Private Sub SetParamDataType(ByVal DataType As DataTypes)
        mDataType = DataType
        ' Null is represented per type: NaN for Single, Nothing for Int32 and Int64, and an empty
        ' string for String. IsNull relies on this. The thresholds start null, so no alarm can
        ' fire until one is assigned, and the limits start at the full range of the type.
        Select Case DataType
            Case DataTypes.Single
                mDataTypeString = EncodedLiterals.SingleTypeName
                mValue = Single.NaN
                mMaxValue = Single.MaxValue
                mMinValue = Single.MinValue
                mAlarmHigh = Single.NaN
                mAlarmLow = Single.NaN

            Case DataTypes.Int32
                mDataTypeString = EncodedLiterals.Int32TypeName
                mValue = Nothing
                mMaxValue = Int32.MaxValue
                mMinValue = Int32.MinValue
                mAlarmHigh = Nothing
                mAlarmLow = Nothing

            Case DataTypes.Int64
                mDataTypeString = EncodedLiterals.Int64TypeName
                mValue = Nothing
                mMaxValue = Int64.MaxValue
                mMinValue = Int64.MinValue
                mAlarmHigh = Nothing
                mAlarmLow = Nothing

            Case DataTypes.String
                mDataTypeString = EncodedLiterals.StringTypeName
                mValue = ""
                mMaxValue = ""
                mMinValue = ""
                mAlarmHigh = ""
                mAlarmLow = ""
        End Select

    End Sub

    '-------------------------------------------------------------------------------
    ' Description:
    '        Property to return or assign the parameter data type.
    '
    ' Parameters:
    ' Returns: none
    ' Globals: 
    ' Comments: Upon assignment the parameter is reinitialized with the new data
    '           type; all members are reset to their defaults.
    '           Naturally, this change has side effects.
    '-------------------------------------------------------------------------------
    Public Property DataType() As DataTypes
        Get
            Return mDataType
        End Get
        Set(ByVal Value As DataTypes)
            mDataType = Value
            ' Resets the whole parameter apart from LongName. Value, limits and thresholds return
            ' to the type defaults; short name, units, decimal places, alarm flags and Tag are
            ' cleared; a new ParamHash is taken from the shared counter. No adviseParameterChanged
            ' event is raised, and a DataStore column keyed by the old hash no longer matches this
            ' parameter.
            InternalNew(mLongName, mDataType)
        End Set

    End Property

    '-------------------------------------------------------------------------------
    ' Description:
    '        Property to return or assign the parameter hash.  The paramter hash is
    '        a string value that was given to the parameter at construction and is
    '        unique for all parameter objects within the application.
    '
    ' Parameters:
    ' Returns: none
    ' Globals: 
    ' Comments: 
    '-------------------------------------------------------------------------------
    Public Property ParamHash() As String
        Get
            Return mParamHash
        End Get
        Set(ByVal Value As String)
            mParamHash = Value
        End Set
    End Property

    '-------------------------------------------------------------------------------
    ' Description:
    '        Returns the data type.
    '
    ' Parameters:
    ' Returns: none
    ' Globals: 
    ' Comments: This string can be used to feed the dataset generation routine
    '-------------------------------------------------------------------------------
    Public Property DataTypeString() As String
        Get
            Return mDataTypeString
        End Get
        Set(ByVal Value As String)
            mDataTypeString = Value
        End Set
    End Property

    '-------------------------------------------------------------------------------
    ' Description:
    '        Returns a null string which can be used for datasets and the like.
    '
    ' Parameters:
    ' Returns: none
    ' Globals: 
    ' Comments:
    '        The default value of null string is "".  A null parameter value is
    '        displayed as this string.
    '-------------------------------------------------------------------------------
    Public Property NullString() As String
        Get
            Return mNullString
        End Get

        Set(ByVal Value As String)
            mNullString = Value
        End Set

    End Property

    '-------------------------------------------------------------------------------
    ' Description:
    '        Assigns or returns a user assigned value to this object
    '
    ' Parameters:
    ' Returns: none
    ' Globals:
    ' Comments:
    '-------------------------------------------------------------------------------
    Public Property Tag() As Object
        Get
            Tag = mTag
        End Get

        Set(ByVal Value As Object)
            mTag = Value
        End Set
    End Property

    '-------------------------------------------------------------------------------
    ' Description:
    '        Property to get if alarm has been cancelled.
    '
    ' Parameters:
    ' Returns: none
    ' Globals: 
    ' Comments: This value alone cannot indicate if the alarm is active.
    '-------------------------------------------------------------------------------
    Public ReadOnly Property AlarmCancelled() As Boolean
        Get
            Return mAlarmCancelled
        End Get
    End Property

    '-------------------------------------------------------------------------------
    ' Description:
    '        Property to get/set condition of alarm.
    '
    ' Parameters:
    ' Returns: none
    ' Globals: 
    ' Comments:
    '-------------------------------------------------------------------------------
    Public Property AlarmActive() As Boolean
        Get
            Return mAlarmActive
        End Get

        Set(ByVal Value As Boolean)
            ' This setter neither re-evaluates nor raises the event, and the next call to
            ' InternalChangeAlarmState overwrites what is written here.
            mAlarmActive = Value
        End Set
    End Property

    '-------------------------------------------------------------------------------
    ' Description:
    '        Property to get/set if alarm is allowed.    Upon turning this value to
    '        false, the alarm will uncancel itself and set itself to false.
    '
    ' Parameters:
    ' Returns: none
    ' Globals: 
    ' Comments: Setting the values will result in a recheck of parameter values.
    '-------------------------------------------------------------------------------
    Public Property AlarmAllowed() As Boolean
        Get
            Return mAlarmAllowed
        End Get
        Set(ByVal Value As Boolean)
            mAlarmAllowed = Value
            ' Turning alarms off clears both AlarmActive and AlarmCancelled; turning them on
            ' evaluates the current value at once.
            InternalChangeAlarmState()
        End Set
    End Property

    '-------------------------------------------------------------------------------
    ' Description:
    '        Property to get/set the LongName property
    '
    ' Parameters:
    ' Returns: none
    ' Globals: 
    ' Comments: The long name is typically the Loggings portion of a parameter.
    '-------------------------------------------------------------------------------
    Public Property LongName() As String
        Get
            Return mLongName
        End Get

        Set(ByVal Value As String)
            mLongName = Value
        End Set
    End Property

    '-------------------------------------------------------------------------------
    ' Description:
    '        Property to get/set the ShortName property
    '
    ' Parameters:
    ' Returns: none
    ' Globals: 
    ' Comments: The short name is typically the displayed portion of a parameter
    '-------------------------------------------------------------------------------
    Public Property ShortName() As String
        Get
            Return mShortName
        End Get

        Set(ByVal Value As String)
            mShortName = Value
        End Set
    End Property

    '-------------------------------------------------------------------------------
    ' Description:
    '        Property to get/set the Units property
    '
    ' Parameters:
    ' Returns: none
    ' Globals: 
    ' Comments: The units should be around in which the parameter is using
    '-------------------------------------------------------------------------------
    Public Property Units() As String
        Get
            Return mUnits
        End Get

        Set(ByVal Value As String)
            mUnits = Value
        End Set
    End Property

    '-------------------------------------------------------------------------------
    ' Description:
    '        Property to get the parameter as a string.  The string will be rounded
    '        to the appropriate decimal place
    '
    ' Parameters:
    ' Returns: none
    ' Globals: 
    ' Comments: If the parameter is a string, the decimal place is ignored
    '-------------------------------------------------------------------------------
    Public ReadOnly Property StringValue() As String
        Get
            Return MakeString(mValue)
        End Get
    End Property

    '-------------------------------------------------------------------------------
    ' Description:
    '        Property to get/set the decimal place resolution for this parameter.  
    '
    ' Parameters:
    ' Returns: none
    ' Globals: 
    ' Comments: Set always causes the adviseParameterChanged event to fire regardless of
    '           whether the parameter value has been changed because of the StringValue
    '           property.
    '-------------------------------------------------------------------------------
    Public Property DecimalPlaces() As Integer
        Get
            Return mDecimalPlaces
        End Get

        Set(ByVal Value As Integer)
            mDecimalPlaces = Value
            ' DecimalPlaces has no effect on the alarm outcome; the re-evaluation is what raises
            ' adviseParameterChanged so displays can refresh StringValue.
            InternalChangeAlarmState()
        End Set
    End Property

    '-------------------------------------------------------------------------------
    ' Description:
    '        Property to get/set the high value threshold of this parameter.
    '
    ' Parameters:
    ' Returns: none
    ' Globals: 
    ' Comments: Setting a high value causes a recheck of the alarm state
    '-------------------------------------------------------------------------------
    Public Property AlarmHigh() As Object
        Get
            Return mAlarmHigh
        End Get

        Set(ByVal Value As Object)

            ' The runtime type's full name must equal mDataTypeString exactly. No conversion is
            ' attempted, so a boxed value of another numeric type is rejected even when it would
            ' fit. Nothing cannot pass, because GetType is called on it.
            If Value.GetType.ToString <> mDataTypeString Then
                Throw New System.ArgumentException("Attempt to assign an incorrect type to AlarmHigh")
            End If

            mAlarmHigh = Value
            InternalChangeAlarmState()
        End Set
    End Property

    '-------------------------------------------------------------------------------
    ' Description:
    '        Property to get/set the low value threshold of this parameter.
    '
    ' Parameters:
    ' Returns: none
    ' Globals: 
    ' Comments: Setting a low value causes a recheck of the alarm state
    '-------------------------------------------------------------------------------
    Public Property AlarmLow() As Object
        Get
            Return mAlarmLow
        End Get

        Set(ByVal Value As Object)
            If Value.GetType.ToString <> mDataTypeString Then
                Throw New System.ArgumentException("Attempt to assign an incorrect type to AlarmLow")
            End If

            mAlarmLow = Value
            InternalChangeAlarmState()
        End Set
    End Property


    '-------------------------------------------------------------------------------
    ' Description:
    '        Property to get/set the value of this parameter.  
    '
    ' Parameters:
    ' Returns: none
    ' Globals: 
    ' Comments: Property set causes a check on the alarm state but does not necessarily
    '           cause a state change to the alarm.
    '-------------------------------------------------------------------------------
    Public Property Value() As Object
        Get
            Return mValue
        End Get

        Set(ByVal Value As Object)
            ' Same exact-type check as AlarmHigh. Because Nothing is refused, an Int32 or Int64
            ' value cannot be put back into its null state through this property.
            If Value.GetType.ToString <> mDataTypeString Then
                Throw New System.ArgumentException("Attempt to assign an incorrect type to Value")
            End If
            mValue = Value
            InternalChangeAlarmState()
        End Set
    End Property

    '-------------------------------------------------------------------------------
    ' Description:
    '        Property to get/set the maximum value of this parameter
    '
    ' Parameters:
    ' Returns: none
    ' Globals: 
    ' Comments:
    '-------------------------------------------------------------------------------
    Public Property MaxValue() As Object
        Get
            Return mMaxValue
        End Get

        Set(ByVal Value As Object)

            ' MaxValue and MinValue are only stored; InternalChangeAlarmState compares the value
            ' against AlarmHigh and AlarmLow alone, so changing a limit raises the event without
            ' changing the alarm result.
            If Value.GetType.ToString <> mDataTypeString Then
                Throw New System.ArgumentException("Attempt to assign an incorrect type to MaxValue")
            End If

            mMaxValue = Value
            InternalChangeAlarmState()
        End Set
    End Property

    '-------------------------------------------------------------------------------
    ' Description:
    '        Property to get/set the minimum value of this parameter
    '
    ' Parameters:
    ' Returns: none
    ' Globals: 
    ' Comments:
    '-------------------------------------------------------------------------------
    Public Property MinValue() As Object
        Get
            Return mMinValue
        End Get

        Set(ByVal Value As Object)

            If Value.GetType.ToString <> mDataTypeString Then
                Throw New System.ArgumentException("Attempt to assign an incorrect type to MinValue")
            End If

            mMinValue = Value
            InternalChangeAlarmState()
        End Set
    End Property

    '-------------------------------------------------------------------------------
    ' Description:
    '        Returns the object in string form
    '
    ' Parameters:
    ' Returns: none
    ' Globals: 
    ' Comments: Used for debugging mostly
    '-------------------------------------------------------------------------------
    Public Overrides Function ToString() As String
        Dim s As String

        ' Fields are joined without separators, so the result cannot be split back into fields.
        ' Convert.ToString turns a Nothing value into an empty string. MaxValue and MinValue are
        ' never Nothing, because their setters refuse it.
        s = mParamHash & mLongName & mShortName & mUnits & Convert.ToString(mValue) & _
                    mMaxValue.ToString & mMinValue.ToString & mDecimalPlaces.ToString & _
                    mAlarmActive.ToString
        ' AlarmHigh and AlarmLow start as Nothing for Int32 and Int64 parameters, hence the
        ' guards.
        If mAlarmHigh IsNot Nothing Then
            s = s & mAlarmHigh.ToString
        End If
        If mAlarmLow IsNot Nothing Then
            s = s & mAlarmLow.ToString
        End If

        s = s & mAlarmAllowed.ToString & mAlarmCancelled.ToString & mDataTypeString & mNullString

        Return s
    End Function

    '-------------------------------------------------------------------------------
    ' Description:
    '       Returns the next available parameter name string
    '
    ' Parameters:
    ' Returns: none
    ' Globals: 
    ' Comments: 
    '-------------------------------------------------------------------------------
    Public Shared Function GetNextHash() As String
        ' Advances the counter and then returns it, as the constructor does, so the hash is one no
        ' parameter holds yet.
        mCounter = mCounter + 1
        Return mCounter.ToString
    End Function

    '-------------------------------------------------------------------------------
    ' Description:
    '       Cancels the effect of the AlarmActive property.   Useful when momentary
    '       acknowledgement from the user is required.
    '
    ' Parameters:
    ' Returns: none
    ' Globals: 
    ' Comments: Alarm can reassert if re-entrant conditions are met.
    '-------------------------------------------------------------------------------
    Public Sub CancelAlarm()
        ' Cancelling while no alarm is active has no lasting effect, because the re-evaluation
        ' clears the flag again.
        mAlarmCancelled = True
        InternalChangeAlarmState()
    End Sub

    '-------------------------------------------------------------------------------
    ' Description:
    '       Uncancels the alarm which allows the alarm to return back to its true state
    '       based on the checks that are done.
    '
    ' Parameters:
    ' Returns: none
    ' Globals: 
    ' Comments: 
    '-------------------------------------------------------------------------------
    Public Sub UnCancelAlarm()
        ' If the value is still outside a threshold, the alarm is reported again at once.
        mAlarmCancelled = False
        InternalChangeAlarmState()
    End Sub

    '-------------------------------------------------------------------------------
    ' Description:
    '       Checks if the value passed in is a null value
    '
    ' Parameters: Parameter Value to check
    ' Returns: TRUE if parameterValue is null, False otherwise
    ' Globals: 
    ' Comments: 
    '-------------------------------------------------------------------------------
    Public Function IsNull(ByVal paramValue As Object) As Boolean
        Dim bNull As Boolean
        bNull = False

        ' Uses the parameter's own DataType, not the argument's runtime type, so an argument boxed
        ' as another type throws InvalidCastException. For Int32 and Int64 zero is a real value
        ' and only Nothing is null; for strings both Nothing and an empty string count as null.
        Select Case DataType
            Case DataTypes.Single
                bNull = Single.IsNaN(DirectCast(paramValue, Single))
            Case DataTypes.Int32
                bNull = (paramValue Is Nothing)
            Case DataTypes.Int64
                bNull = (paramValue Is Nothing)
            Case DataTypes.String
                bNull = ((DirectCast(paramValue, String) Is Nothing) OrElse (DirectCast(paramValue, String) = ""))
        End Select

        Return bNull
    End Function

    '-------------------------------------------------------------------------------
    ' Description:
    '        Checks if the objectValue is GREATER than the objectThreshold based on
    '        the DataType of the parameter
    '
    ' Parameters: objectValue - value to check
    '                 objectThreshold - value to check against
    ' Returns: TRUE if objectValue > objectThreshold, FALSE otherwise
    ' Globals: 
    ' Comments: 
    '-------------------------------------------------------------------------------
    Private Function IsExceedingHighThreshold(ByVal objectValue As Object, _
                                           ByVal objectThreshold As Object) As Boolean
        Dim result As Boolean
        result = False
        Select Case DataType
            Case DataTypes.Single
                result = DirectCast(objectValue, Single) > DirectCast(objectThreshold, Single)
            Case DataTypes.Int32
                result = DirectCast(objectValue, Integer) > DirectCast(objectThreshold, Integer)
            Case DataTypes.Int64
                result = DirectCast(objectValue, Long) > DirectCast(objectThreshold, Long)
            ' Strings have no ordering here: any value that differs from the threshold counts as
            ' exceeding it.
            Case DataTypes.String
                result = (DirectCast(objectValue, String) <> DirectCast(objectThreshold, String))
        End Select
        Return result
    End Function

    '-------------------------------------------------------------------------------
    ' Description:
    '       Checks if the objectValue is LESS than the objectThreshold based on
    '        the DataType of the parameter
    '
    ' Parameters: objectValue - value to check
    '                 objectThreshold - value to check against
    ' Returns: TRUE if objectValue < objectThreshold, FALSE otherwise
    ' Globals: 
    ' Comments: 
    '-------------------------------------------------------------------------------
    Private Function IsExceedingLowThreshold(ByVal objectValue As Object, _
                                           ByVal objectThreshold As Object) As Boolean
        Dim result As Boolean
        result = False
        Select Case DataType
            Case DataTypes.Single
                result = DirectCast(objectValue, Single) < DirectCast(objectThreshold, Single)
            Case DataTypes.Int32
                result = DirectCast(objectValue, Integer) < DirectCast(objectThreshold, Integer)
            Case DataTypes.Int64
                result = DirectCast(objectValue, Long) < DirectCast(objectThreshold, Long)
            Case DataTypes.String
                ' As in IsExceedingHighThreshold, any string that differs from the threshold
                ' counts, so a string parameter with both thresholds set alarms unless its value
                ' equals both.
                result = (DirectCast(objectValue, String) <> DirectCast(objectThreshold, String))
        End Select
        Return result
    End Function

    '-------------------------------------------------------------------------------
    ' Description:
    '       returns the parameter as a string based on the value passed in and the
    '       datatype of the parameter
    '
    ' Parameters: objectValue  - the value to check
    ' Returns: the string to return
    ' Globals: 
    ' Comments: Returns rounded values for single and returns the null string if
    '           value is NULL
    '-------------------------------------------------------------------------------
    Private Function MakeString(ByVal objectValue As Object) As String
        Dim s As String
        Dim formatString As String

        s = ""
        formatString = "0"

        ' A null value for the type, such as NaN for Single, is shown as NullString.
        If IsNull(objectValue) Then
            s = mNullString
        Else
            Select Case DataType
                Case DataTypes.Single
                    ' Builds "0" followed by a point and one zero per decimal place. DecimalPlaces
                    ' 2 gives "0.00", so 3.14159 shows as "3.14". Zero or negative DecimalPlaces
                    ' leaves "0", so 3.7 shows as "4".
                    If (mDecimalPlaces > 0) Then
                        formatString = formatString & "."
                        Dim i As Integer
                        For i = 0 To mDecimalPlaces - 1
                            formatString = formatString & "0"
                        Next
                    End If
                    ' No format provider is passed, so the decimal separator comes from the
                    ' current thread culture.
                    s = DirectCast(objectValue, Single).ToString(formatString)

                ' DecimalPlaces is ignored for the integer and string types.
                Case DataTypes.Int32
                    s = DirectCast(objectValue, Integer).ToString

                Case DataTypes.Int64
                    s = DirectCast(objectValue, Long).ToString

                Case DataTypes.String
                    s = DirectCast(objectValue, String)

            End Select
        End If

        Return s
    End Function

    '-------------------------------------------------------------------------------
    ' Description:
    '       Checks if the alarm state has changed and sets the state accordingly
    '
    ' Parameters:
    ' Returns: none
    ' Globals: 
    ' Comments: Raises an event when the status is changed.
    '-------------------------------------------------------------------------------
    Private Sub InternalChangeAlarmState()
        ' Every call ends by raising adviseParameterChanged, even when neither flag changed, so
        ' any setter that calls this notifies listeners.
        Dim bAlarmOn As Boolean

        ' The alarm is only evaluated when alarms are allowed and the value is not null; in every
        ' other case AlarmActive and AlarmCancelled are both forced to False.
        If mAlarmAllowed = True Then

            ' Only do checks is value is not NULL
            If Not IsNull(mValue) Then


                ' Either threshold alone can raise the alarm, and a null threshold is skipped, so
                ' with both null the alarm stays off. Comparisons are strict: with AlarmHigh 10, a
                ' value of 10 does not alarm and 10.5 does.
                bAlarmOn = False
                ' Check alarm status based on conditions passed - 
                If Not IsNull(mAlarmHigh) Then
                    If IsExceedingHighThreshold(mValue, mAlarmHigh) Then
                        bAlarmOn = True
                    End If

                End If
                If Not IsNull(mAlarmLow) Then
                    If IsExceedingLowThreshold(mValue, mAlarmLow) Then
                        bAlarmOn = True
                    End If
                End If

                ' AlarmActive stays True after CancelAlarm; callers need both AlarmActive and
                ' AlarmCancelled to decide whether to show the alarm.
                mAlarmActive = bAlarmOn
                ' A cancel only lasts while the alarm stays active. Once the value is back inside
                ' the thresholds the cancelled flag is cleared, so a later excursion alarms again.
                If (mAlarmActive = False) Then
                    mAlarmCancelled = False
                End If

            Else    ' - Value is NULL
                mAlarmActive = False
                mAlarmCancelled = False
            End If

        Else    ' - Alarms are not allowed.   Just set value to false
            mAlarmActive = False
            mAlarmCancelled = False
        End If

        ' Raise parameter changed event 
        RaiseEvent adviseParameterChanged(Me)
    End Sub

End Class
