' Models one named entry of a property list, keeping a display string (Text) and a stored value
' (Value) in step by converting between them according to PType. Setting Text runs TextToValue,
' and setting Value or DefaultValue runs ValueToText. PType, and for lists TextArray and
' ValueArray, must therefore be set before either conversion runs. The Yes and No captions for
' boolean entries are shared by every instance and changed through SetYesNo.
Option Strict Off
Option Explicit On

<System.Runtime.InteropServices.ProgId("BProp_NET.BProp")> Public Class BProp

	Public Enum enuPropTypes
		eptText
		eptBool
        eptDate
		eptList
		eptMemo
		eptTree
		eptArray
		eptFont
		eptColor
		eptGroup
        eptHotkey
        eptFile
        eptTime
        eptFolder
        eptButton
	End Enum

	Private mType As enuPropTypes
	Private mName As String
	Private mCaption As String
	Private mText As String
	Private mValue As Object
	Private mDefaultValue As Object
    Private mDatabaseValue As Object
	''' <summary>
	''' Parallel to mTextArray: the value at each index belongs to the text at the same index, so
	''' both arrays need the same bounds.
	''' </summary>
	Private mValueArray() As Object
	Private mTextArray() As String
	Private mVisible As Boolean
	Private mLocked As Boolean
	Private mDisabled As Boolean
	Private mChecked As Boolean
	Private mExpanded As Boolean
	Private mTag As Object
	Private mToolTipText As String
	''' <summary>
	''' Back-reference to the owning collection, set by BProps.Add and cleared in Finalize.
	''' </summary>
	Private mCB_Props As BProps

	''' <summary>
	''' When set, a list value with no entry in mValueArray is replaced by the first entry during
	''' ValueToText.
	''' </summary>
	Private bSelectOnly As Boolean
	Private mFilter As String
	Private mLevel As String
    Private bSetCheckedToSubItems As Boolean

    Public Property Context As String
    Public Property ParentName As String

    Property SetCheckedToSubItems() As Boolean
        Get
            SetCheckedToSubItems = bSetCheckedToSubItems
        End Get
        Set(ByVal Value As Boolean)
            bSetCheckedToSubItems = Value
        End Set
    End Property

    Property Checked() As Boolean
		Get
			Checked = mChecked
		End Get
		Set(ByVal Value As Boolean)
			mChecked = Value
		End Set
	End Property

    Friend Property CB_Props() As BProps
		Get
			CB_Props = mCB_Props
		End Get
		Set(ByVal Value As BProps)
			mCB_Props = Value
		End Set
	End Property

	Property Name() As String
		Get
			Name = mName
		End Get
		Set(ByVal Value As String)
			mName = Value
		End Set
	End Property

	''' <summary>
	''' Returns Name, which BProps used as its case-insensitive dictionary key at Add time; renaming
	''' afterwards does not move the item to a new key.
	''' </summary>
	ReadOnly Property Key() As String
		Get
			Key = mName
		End Get
	End Property

	Property Caption() As String
		Get
			Caption = mCaption
		End Get
		Set(ByVal Value As String)
			mCaption = Value
		End Set
	End Property

	Property Text() As String
		Get
			Text = mText
		End Get
		Set(ByVal Value As String)
			' Text is kept as given even when TextToValue cannot map it, in which case Value
			' becomes Nothing, or 0 for dates.
			mText = Value
            mValue = TextToValue(Value)
        End Set
	End Property


    Property TextArray() As String()
        Get
            TextArray = mTextArray
        End Get
        Set(ByVal Value As String())
            mTextArray = Value
        End Set
    End Property

    Property ValueArray() As Object()
        Get
            ValueArray = mValueArray
        End Get
        Set(ByVal Value As Object())
            mValueArray = Value
        End Set
    End Property

    Property Value() As Object
        Get
            Value = mValue
        End Get
        Set(ByVal Value As Object)
            mValue = Value
            ' A Nothing value shows the default's text, so clearing Value displays DefaultValue
            ' while Value itself stays Nothing.
            If IsNothing(mValue) Then
                mText = ValueToText(mDefaultValue)
            Else
                mText = ValueToText(Value)
            End If
        End Set
    End Property

    Property DefaultValue() As Object
        Get
            DefaultValue = mDefaultValue
        End Get
        Set(ByVal Value As Object)
            mDefaultValue = Value
            ' Text follows the default only while no value is set, or for a boolean holding an
            ' empty string, so a new default never overwrites the text of an existing value.
            If IsNothing(mValue) OrElse
                (mType = enuPropTypes.eptBool AndAlso mValue.ToString = "") Then
                mText = ValueToText(Value)
            End If
        End Set
    End Property

    Property PType() As enuPropTypes
        Get
            PType = mType
        End Get
        Set(ByVal Value As enuPropTypes)
            mType = Value
        End Set
    End Property

    Property Visible() As Boolean
        Get
            Visible = mVisible
        End Get
        Set(ByVal Value As Boolean)
            mVisible = Value
        End Set
    End Property

    Property Locked() As Boolean
        Get
            Locked = mLocked
        End Get
        Set(ByVal Value As Boolean)
            mLocked = Value
        End Set
    End Property

    Property Expanded() As Boolean
        Get
            Expanded = mExpanded
        End Get
        Set(ByVal Value As Boolean)
            mExpanded = Value
        End Set
    End Property

    Property Disabled() As Boolean
        Get
            Disabled = mDisabled
        End Get
        Set(ByVal Value As Boolean)
            mDisabled = Value
        End Set
    End Property

    Property ToolTipText() As String
        Get
            ToolTipText = mToolTipText
        End Get
        Set(ByVal Value As String)
            mToolTipText = Value
        End Set
    End Property

    Property Tag() As Object
        Get
            Tag = mTag
        End Get
        Set(ByVal Value As Object)
            mTag = Value
        End Set
    End Property

    Property SelectOnly() As Boolean
        Get
            SelectOnly = bSelectOnly
        End Get
        Set(ByVal Value As Boolean)
            bSelectOnly = Value
        End Set
    End Property

    Property Filter_Renamed() As String
        Get
            Filter_Renamed = mFilter
        End Get
        Set(ByVal Value As String)
            mFilter = Value
        End Set
    End Property

    Property Level() As String
        Get
            Level = mLevel
        End Get
        Set(ByVal Value As String)
            mLevel = Value
        End Set
    End Property

    Property DatabaseValue() As Object
        Get
            DatabaseValue = mDatabaseValue
        End Get
        Set(ByVal Value As Object)
            mDatabaseValue = Value
        End Set
    End Property

    ''' <summary>
    ''' Returns Nothing for an unmatched list entry, 1 or 0 for booleans, a whole day number for
    ''' dates, the ParseKeyName result for hotkeys and the text itself otherwise; any conversion
    ''' error goes to the handler.
    ''' </summary>
    Friend Function TextToValue(ByVal sText As String) As Object
		Dim i As Integer

		On Error GoTo ErrorHandler
		TextToValue = Nothing
		If mType = enuPropTypes.eptList Then
            ' Lookup is by position. Example: texts {"Low","High"} with values {1,2} turn "High"
            ' into 2, and an unknown text leaves Nothing. If TextArray is unset, LBound raises and
            ' the handler returns Nothing.
            For i = LBound(mTextArray) To UBound(mTextArray)
                If sText = mTextArray(i) Then
                    TextToValue = mValueArray(i)
                    Exit For
                End If
            Next
        ElseIf mType = enuPropTypes.eptBool Then
            ' Only an exact match of the shared Yes caption gives 1; any other text, including an
            ' empty one, gives 0.
            If sText = strYes Then
                TextToValue = 1
            Else
                TextToValue = 0
            End If
        ElseIf mType = enuPropTypes.eptDate Then
            If sText <> "" Then
                Dim tempDate As Date = CDate(sText)
                ' The date becomes its OLE Automation day count, rounded to a whole number by
                ' CLng, so no time of day is kept.
                TextToValue = CLng(tempDate.ToOADate)
            Else
                TextToValue = 0
            End If
        ElseIf mType = enuPropTypes.eptTime Then
            TextToValue = sText

        ElseIf mType = enuPropTypes.eptHotkey Then
            TextToValue = ParseKeyName(sText)
        Else

			TextToValue = sText
		End If
		Exit Function
ErrorHandler:
		' Unparsable dates become 0, the same as empty date text; every other type becomes
		' Nothing.
		If mType = enuPropTypes.eptDate Then
			TextToValue = 0
		Else
			TextToValue = Nothing
		End If
	End Function

	''' <summary>
	''' vValue is declared ByRef but only read. Errors give "##########" for every type except
	''' dates, which give an empty string.
	''' </summary>
	Friend Function ValueToText(ByRef vValue As Object) As String
        Dim i As Integer
		Dim bSelectOnlyOK As Boolean

        ValueToText = ""
        On Error GoTo ErrorHandler
        If mType = enuPropTypes.eptList Then
            ' With no TextArray, the result stays empty.
            If IsNothing(mTextArray) Then
            Else
                ' "##########" marks a value with no matching entry, while Nothing and the empty
                ' string give an empty result instead.
                ValueToText = "##########"
                If vValue Is Nothing Then
                    ValueToText = ""
                End If
                If TypeName(vValue) = "String" Then
                    If CStr(vValue) = "" Then
                        ValueToText = ""
                    End If
                End If
                For i = LBound(mTextArray) To UBound(mTextArray)
                    If Not vValue Is Nothing Then
                        ' Equals compares type as well as value, so a boxed Integer 2 does not
                        ' match a Long 2 in ValueArray. With texts {"Low","High"} and values
                        ' {1,2}, the value 2 gives "High".
                        If vValue.Equals(mValueArray(i)) Then
                            ValueToText = mTextArray(i)
                            bSelectOnlyOK = True
                            Exit For
                        End If
                    Else
                        Exit For
                    End If
                Next
                ' An unmatched value, including Nothing or an empty string, falls back to the
                ' first entry. Both the returned text and the stored mValue change, so the value 3
                ' becomes "Low" with mValue 1.
                If bSelectOnly Then
                    If bSelectOnlyOK = False Then
                        ValueToText = mTextArray(LBound(mTextArray))
                        mValue = mValueArray(LBound(mValueArray))
                    End If
                End If
            End If
        ElseIf mType = enuPropTypes.eptBool Then
            ' The strings "" and "0" read as No, and any other string as Yes. Non-strings go
            ' through CInt, so 5 gives Yes, while 0 or Nothing gives No. A value CInt cannot
            ' convert raises, which gives "##########".
            If TypeName(vValue) = "String" Then
                If CStr(vValue) = "" OrElse CStr(vValue) = "0" Then
                    ValueToText = strNo
                Else
                    ValueToText = strYes
                End If
            Else
                If CInt(vValue) = 0 Then
                    ValueToText = strNo
                Else
                    ValueToText = strYes
                End If
            End If
        ElseIf mType = enuPropTypes.eptFont Then
        ElseIf mType = enuPropTypes.eptDate Then
            ' A value that already reads as a date is shown as a date. Otherwise a number is taken
            ' as an OLE Automation day count, so 1.5 is noon of the day after the base date;
            ' anything else gives an empty string.
            If IsDate(vValue) Then
                ValueToText = CDate(vValue)
            Else
                Dim iNumber As Double
                ' Parsing uses the current culture, because no format provider is passed.
                If Double.TryParse(CStr(vValue), System.Globalization.NumberStyles.Any, Nothing, iNumber) Then
                    ValueToText = DateTime.FromOADate(CDbl(vValue))
                Else
                    ValueToText = ""
                End If
            End If
        ElseIf mType = enuPropTypes.eptHotkey Then
            ValueToText = GetKeyNameS(CStr(vValue))

        Else

            ' Text, memo, time and the remaining types use Convert.ToString, which gives an empty
            ' string for Nothing.
            ValueToText = System.Convert.ToString(vValue)
        End If
        Exit Function
ErrorHandler:
        If mType <> enuPropTypes.eptDate Then
            ValueToText = "##########"
        Else
            ValueToText = ""
        End If
    End Function

    ''' <summary>
    ''' The captions are shared, so they are filled in only while either one is empty and never
    ''' overwrite captions already set through SetYesNo.
    ''' </summary>
    Private Sub Class_Initialize_Renamed()
		If strYes = "" Or strNo = "" Then
			SetYesNo("Yes", "No")
		End If
	End Sub
    Public Sub New()
        MyBase.New()
        mCaption = ""
        mText = ""
        mToolTipText = ""
        mFilter = ""
        mLevel = ""
        Class_Initialize_Renamed()
    End Sub
    Private Sub Class_Terminate_Renamed()
		mCB_Props = Nothing
	End Sub
    Protected Overrides Sub Finalize()
        Class_Terminate_Renamed()
        MyBase.Finalize()
    End Sub

    ''' <summary>
    ''' Changes the boolean captions for every BProp at once. This affects later conversions but not
    ''' Text that has already been computed.
    ''' </summary>
    Public Shared Sub SetYesNo(ByVal sYes As String, ByVal sNo As String)
        strYes = sYes
        strNo = sNo
    End Sub
End Class
