' Reads and writes typed preference values in the application's database-backed user preferences,
' adding a layer that splits long strings and arrays into child entries under one path. Writers
' funnel through PrefSetObject, which dispatches on runtime type to the string, string-array and
' object-array writers. Those writers store a marker header at the base path and the pieces under
' path/0, path/1 and so on, and every piece finally reaches PrefSetObjectValue, which picks the
' framework call by PrefType. PrefGetObject reverses this by recognising the headers and
' reassembling the pieces. saveComplexObject and loadComplexObject use reflection over attributed
' properties to persist a whole object below a path, guarded by a type-name-and-version header
' that checkPref verifies before loading.
Imports Act.UI
Imports Act.Shared
Imports Act.Shared.Config
Imports Act.Shared.Utilities
Imports Act.Shared.Diagnostics.ErrorManager
Imports Act.Shared.IHasErrorManager


''' <summary>
''' ''' Siehe Dokumentation "Der PrefManager.docx"
''' </summary>
''' <remarks></remarks>
Public Class PrefManagerDB
    Implements IHasErrorManager

#Region "KlassenVariablen"
    ''' <summary>
    ''' Framework application through which every read, write, existence check and removal goes; the
    ''' constructor sets it, so all methods rely on that having happened.
    ''' </summary>
    Dim WithEvents oActApp As ActApplication
    ''' <summary>
    ''' Collects non-fatal read problems such as missing chunks or wrong headers via SetError,
    ''' whereas failures in writers and most other methods are shown with MsgBox instead.
    ''' </summary>
    Private oErrorManager As IErrorManager

    ''' <summary>
    ''' Joins a base path with a chunk index, element index or property name, e.g. "Foo" and 2 give
    ''' "Foo/2"; PrefRemove uses it too when building child paths.
    ''' </summary>
    Public Const PATH_SEPARATOR As String = "/"
    ''' <summary>
    ''' Long strings and arrays are stored as a header such as
    ''' "!&lt;longstring&gt;0,1,2&lt;/longstring&gt;" at the base path, listing the child keys;
    ''' readers recognise a header only by the stored text starting with the start marker and ending
    ''' with the end marker.
    ''' </summary>
    Public Const LONGSTRING_START As String = "!<longstring>"
    Public Const LONGSTRING_END As String = "</longstring>"
    ''' <summary>
    ''' String arrays get their own marker pair so PrefGetObject can hand back a String() instead of
    ''' an Object().
    ''' </summary>
    Public Const STRINGARRAY_START As String = "!<stringarray>"
    Public Const STRINGARRAY_END As String = "</stringarray>"
    ''' <summary>
    ''' Marker pair for arrays of any other element type; their elements are read back through
    ''' PrefGetObject and so return as an Object().
    ''' </summary>
    Public Const ARRAY_START As String = "!<array>"
    Public Const ARRAY_END As String = "</array>"

#End Region

#Region "Properties"
    ''' <summary>
    ''' Lets callers inspect the errors recorded by the read methods, which return Nothing or empty
    ''' values instead of throwing.
    ''' </summary>
    Public ReadOnly Property ErrorManager() As IErrorManager Implements IHasErrorManager.ErrorManager
        Get
            Return oErrorManager
        End Get
    End Property
#End Region

#Region "Konstruktor"
    ''' <summary>
    ''' Keeps the application reference for all later storage calls and creates the error manager
    ''' labelled with this class's full type name.
    ''' </summary>
    Public Sub New(ByRef actApp As ActApplication)
        Try

            oActApp = actApp
            Try
                If oErrorManager Is Nothing Then
                    oErrorManager = New ErrorManager("Class: " & Me.GetType().FullName)
                End If
            Catch ex As Exception

            End Try

        Catch ex As Exception
            MsgBox("Fehler in PrefManagerDB.New()" & vbCrLf & vbCrLf & ex.ToString)
        End Try
    End Sub
#End Region

#Region "Speichern"
    ''' <summary>
    ''' Strings up to 5000 characters are stored as one Char array; longer ones are cut into
    ''' 5000-character chunks at PrefPath/0, PrefPath/1 and so on, with a longstring header written
    ''' at PrefPath after all chunks. A Nothing value is stored as an empty string.
    ''' </summary>
    Public Sub PrefSetString(ByVal PrefPath As String, ByVal Value As String, ByVal userID As System.Guid, ByVal PrefType As PrefOptionAttribute.PrefType)
        Try
            ' NoSyncPref means the value is never persisted; each public writer returns at this
            ' point before touching storage.
            If PrefType = PrefOptionAttribute.PrefType.NoSyncPref Then
                Exit Sub
            End If

            If String.IsNullOrEmpty(Value) Then
                Value = String.Empty
            End If

            ' For a GlobalPref the entry and its whole hive are removed first, so chunks left over
            ' from an earlier, longer value cannot be picked up later.
            Select Case PrefType
                Case PrefOptionAttribute.PrefType.GlobalPref
                    PrefRemove(PrefPath, True)
            End Select

            ' A value of exactly 5000 characters still goes through this single-entry branch; only
            ' 5001 and more are chunked.
            If Value.Length <= 5000 Then
                PrefSetStringValue(PrefPath, Value, userID, PrefType)
            Else
                ' Trace for a 12000-character value: chunk 0 takes characters 0 to 4999, chunk 1
                ' takes 5000 to 9999, then 2000 remain, so the else branch writes chunk 2 and ends
                ' the loop; the header becomes "!<longstring>0,1,2</longstring>".
                Dim i As Integer
                Dim longStringInfo As String = LONGSTRING_START
                Dim counter As Integer = 0

                i = 0
                While i <= Value.Length - 1
                    longStringInfo &= counter.ToString & ","
                    Dim tmp() As Char
                    ' A remainder of exactly 5000 also uses this branch, so a 10000-character
                    ' value ends after chunks 0 and 1 with no empty third chunk.
                    If (Value.Length - i) >= 5000 Then
                        tmp = Value.ToCharArray(i, 5000)
                        ' Chunks go straight to PrefSetObjectValue as Char arrays, bypassing
                        ' PrefSetString so they are never split again.
                        PrefSetObjectValue(PrefPath & PATH_SEPARATOR & counter.ToString, tmp, userID, PrefType)
                        i += 5000
                    Else
                        tmp = Value.ToCharArray(i, Value.Length - i)
                        PrefSetObjectValue(PrefPath & PATH_SEPARATOR & counter.ToString, tmp, userID, PrefType)
                        i = Value.Length
                    End If
                    counter += 1
                End While

                ' Removes the comma left after the last key, turning "0,1,2," into "0,1,2".
                longStringInfo = longStringInfo.TrimEnd(","c)
                longStringInfo &= LONGSTRING_END

                ' Only a warning; the header write below is still attempted. Each chunk adds its
                ' index and a comma, so this needs a very large number of chunks.
                If longStringInfo.Length > 5000 Then
                    MsgBox("Unerwarteter Fehler: LongStringInfo ist länger als 5000 Zeichen. Wahrscheinlich wird beim Schreiben der Preference ein Fehler auftreten.")
                End If
                Try
                    ' The header is written last, after all chunks, and a failure here is only
                    ' reported, leaving the chunks in place without a header.
                    PrefSetStringValue(PrefPath, longStringInfo, userID, PrefType)
                Catch ex As Exception
                    MsgBox(ex.ToString)
                End Try

            End If

        Catch ex As Exception
            MsgBox("Fehler in PrefManagerDB.PrefSetString()" & vbCrLf & vbCrLf & ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Each element is written through PrefSetString at PrefPath/i, so an element over 5000
    ''' characters gets its own chunks below PrefPath/i, and the header
    ''' "!&lt;stringarray&gt;0,1,...&lt;/stringarray&gt;" goes to PrefPath. A Nothing or empty array
    ''' yields "!&lt;stringarray&gt;&lt;/stringarray&gt;", which PrefGetStringArray reads back as a
    ''' zero-length array.
    ''' </summary>
    Public Sub PrefSetStringArray(ByVal PrefPath As String, ByVal stringArray() As String, ByVal userID As System.Guid, ByVal PrefType As PrefOptionAttribute.PrefType)
        Try
            If PrefType = PrefOptionAttribute.PrefType.NoSyncPref Then
                Exit Sub
            End If

            If stringArray Is Nothing Then
                stringArray = New String() {}
            End If

            Select Case PrefType
                Case PrefOptionAttribute.PrefType.GlobalPref
                    PrefRemove(PrefPath, True)
            End Select

            Dim i As Integer
            Dim arrayInfo As String = STRINGARRAY_START
            For i = 0 To stringArray.Length - 1
                arrayInfo &= i.ToString & ","
                ' Nothing and empty elements are both stored as an empty string so every index
                ' listed in the header has an entry.
                If Not String.IsNullOrEmpty(stringArray(i)) Then
                    PrefSetString(PrefPath & PATH_SEPARATOR & i.ToString, stringArray(i), userID, PrefType)
                Else
                    PrefSetString(PrefPath & PATH_SEPARATOR & i.ToString, String.Empty, userID, PrefType)
                End If
            Next
            arrayInfo = arrayInfo.TrimEnd(","c)
            arrayInfo &= STRINGARRAY_END

            If arrayInfo.Length > 5000 Then
                MsgBox("Unerwarteter Fehler: ArrayInfo ist länger als 5000 Zeichen. Wahrscheinlich wird beim Schreiben der Preference ein Fehler auftreten.")
            End If
            Try
                PrefSetStringValue(PrefPath, arrayInfo, userID, PrefType)
            Catch ex As Exception
                MsgBox(ex.ToString)
            End Try

        Catch ex As Exception
            MsgBox("Fehler in PrefManagerDB.PrefSetStringArray()" & vbCrLf & vbCrLf & ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Each element goes through PrefSetObject, so nested arrays recurse into deeper paths. A
    ''' Nothing element writes nothing but is still listed in the header; PrefGetObjectArray then
    ''' finds it missing, records an error and returns Nothing in that slot.
    ''' </summary>
    Public Sub PrefSetObjectArray(ByVal PrefPath As String, ByVal objectArray() As Object, ByVal userID As System.Guid, ByVal PrefType As PrefOptionAttribute.PrefType)
        Try
            If PrefType = PrefOptionAttribute.PrefType.NoSyncPref Then
                Exit Sub
            End If

            If objectArray Is Nothing Then
                objectArray = New Object() {}
            End If

            Dim i As Integer
            Dim arrayInfo As String = ARRAY_START
            Select Case PrefType
                Case PrefOptionAttribute.PrefType.GlobalPref
                    PrefRemove(PrefPath, True)
            End Select

            For i = 0 To objectArray.Length - 1
                ' Every index is listed in the header whether or not the element write stores
                ' anything.
                arrayInfo &= i.ToString & ","
                PrefSetObject(PrefPath & PATH_SEPARATOR & i.ToString, objectArray(i), userID, PrefType)
            Next
            arrayInfo = arrayInfo.TrimEnd(","c)
            arrayInfo &= ARRAY_END

            If arrayInfo.Length > 5000 Then
                MsgBox("Unerwarteter Fehler: ArrayInfo ist länger als 5000 Zeichen. Wahrscheinlich wird beim Schreiben der Preference ein Fehler auftreten.")
            End If
            Try
                PrefSetStringValue(PrefPath, arrayInfo, userID, PrefType)
            Catch ex As Exception
                MsgBox(ex.ToString)
            End Try

        Catch ex As Exception
            MsgBox("Fehler in PrefManagerDB.PrefSetObjectArray()" & vbCrLf & vbCrLf & ex.ToString)
        End Try
    End Sub


    ''' <summary>
    ''' Integers are passed on as raw values, so they reach PrefSetObjectValue unchanged and keep
    ''' their type, which PrefGetInteger relies on when it type-checks the stored value.
    ''' </summary>
    Public Sub PrefSetInteger(ByVal PrefPath As String, ByVal value As Integer, ByVal userID As System.Guid, ByVal PrefType As PrefOptionAttribute.PrefType)
        Try
            If PrefType = PrefOptionAttribute.PrefType.NoSyncPref Then
                Exit Sub
            End If

            PrefSetObject(PrefPath, value, userID, PrefType)

        Catch ex As Exception
            MsgBox("Fehler in PrefManagerDB.PrefSetInteger()" & vbCrLf & vbCrLf & ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Same as PrefSetInteger; the Boolean keeps its type for PrefGetBool's type check.
    ''' </summary>
    Public Sub PrefSetBool(ByVal PrefPath As String, ByVal value As Boolean, ByVal userID As System.Guid, ByVal PrefType As PrefOptionAttribute.PrefType)
        Try
            If PrefType = PrefOptionAttribute.PrefType.NoSyncPref Then
                Exit Sub
            End If

            PrefSetObject(PrefPath, value, userID, PrefType)

        Catch ex As Exception
            MsgBox("Fehler in PrefManagerDB.PrefSetBool()" & vbCrLf & vbCrLf & ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Central dispatcher for all typed writes. String() is tested before the general array case so
    ''' string arrays get the stringarray format, and plain String is tested after arrays; anything
    ''' else is stored as a raw object.
    ''' </summary>
    Public Sub PrefSetObject(ByVal PrefPath As String, ByVal value As Object, ByVal userID As System.Guid, ByVal PrefType As PrefOptionAttribute.PrefType)
        Try
            If PrefType = PrefOptionAttribute.PrefType.NoSyncPref Then
                Exit Sub
            End If

            Select Case PrefType
                Case PrefOptionAttribute.PrefType.GlobalPref
                    ' The removal happens before the Nothing check, so writing Nothing as a
                    ' GlobalPref clears the existing entry and its children without storing
                    ' anything new.
                    PrefRemove(PrefPath, True)
            End Select

            If value Is Nothing Then
                'Nothing to do
            Else
                If TypeOf value Is String() Then
                    PrefSetStringArray(PrefPath, TryCast(value, String()), userID, PrefType)
                ElseIf value.GetType.IsArray Then
                    ' Cast boxes each element, e.g. an Integer() {4, 7} becomes Object() {4, 7},
                    ' and each element is then written by PrefSetObject as an integer.
                    PrefSetObjectArray(PrefPath, CType(value, Array).Cast(Of Object)().ToArray(), userID, PrefType)
                ElseIf TypeOf value Is String Then
                    PrefSetString(PrefPath, TryCast(value, String), userID, PrefType)
                Else
                    PrefSetObjectValue(PrefPath, value, userID, PrefType)
                End If
            End If

        Catch ex As Exception
            MsgBox("Fehler in PrefManagerDB.PrefSetObject()" & vbCrLf & vbCrLf & ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Stores a string as a Char array with no length check; PrefSetString uses it for values up to
    ''' 5000 characters and for headers. An empty value gives the bounds 0 To -1, a zero-length
    ''' array.
    ''' </summary>
    Public Sub PrefSetStringValue(ByVal PrefPath As String, ByVal value As String, ByVal userID As System.Guid, ByVal PrefType As PrefOptionAttribute.PrefType)
        Try
            If PrefType = PrefOptionAttribute.PrefType.NoSyncPref Then
                Exit Sub
            End If

            If String.IsNullOrEmpty(value) Then
                value = String.Empty
            End If

            'OK dann speicher ich das mal so:)
            Dim tmp(0 To value.Length - 1) As Char 'Das ist ja hoffentlich nicht so ein RIESEn string. Sonst hab ich ein Problem ;-)
            value.CopyTo(0, tmp, 0, value.Length)
            PrefSetObjectValue(PrefPath, tmp, userID, PrefType)

        Catch ex As Exception
            MsgBox("Fehler in PrefManagerDB.PrefSetStringValue()" & vbCrLf & vbCrLf & ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Last step of every write. A GlobalPref updates an existing entry through
    ''' AdminUpdateDBPreference and creates a new one with SetObjectValue for userID; a PrivatePref
    ''' is first created with an empty Char array, then updated through PrefSetObjectValueIntern; a
    ''' StandardPref goes straight to PrefSetObjectValueIntern. A Nothing value is never written.
    ''' </summary>
    Public Sub PrefSetObjectValue(ByVal PrefPath As String, ByVal value As Object, ByVal userID As System.Guid, ByVal PrefType As PrefOptionAttribute.PrefType)
        Try
            If PrefType = PrefOptionAttribute.PrefType.NoSyncPref Then
                Exit Sub
            End If

            If value Is Nothing Then
                Exit Sub
            End If

            Select Case PrefType
                Case PrefOptionAttribute.PrefType.GlobalPref
                    ' PrefExist checks the entry for the framework's current user, not for the
                    ' userID passed in; the PrivatePref branch below relies on the same check.
                    If PrefExist(PrefPath) Then
                        oActApp.ActFramework.Preferences.UserPreferences.AdminUpdateDBPreference(PrefPath, value)
                    Else
                        oActApp.ActFramework.Preferences.UserPreferences.SetObjectValue(PrefPath, value, userID)

                    End If
                Case PrefOptionAttribute.PrefType.PrivatePref
                    If Not PrefExist(PrefPath) Then
                        ' The placeholder makes the entry exist before the change-detecting write
                        ' below; because the placeholder compares as "", an empty new value is not
                        ' written a second time.
                        Dim tmp() As Char = {}
                        oActApp.ActFramework.Preferences.UserPreferences.SetObjectValue(PrefPath, CType(tmp, Object), userID)
                        PrefSetObjectValueIntern(PrefPath, value, userID)
                    Else
                        PrefSetObjectValueIntern(PrefPath, value, userID)
                    End If
                Case PrefOptionAttribute.PrefType.StandardPref
                    PrefSetObjectValueIntern(PrefPath, value, userID)
            End Select

        Catch ex As Exception
            MsgBox("Fehler in PrefManagerDB.PrefSetObjectValue()" & vbCrLf & vbCrLf & ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Writes only when the string form of the new value differs from the stored one. Char()
    ''' converts to its text, Integer 5 to "5" and True to "True", so a stored Char() "5" and a new
    ''' Integer 5 compare equal and nothing is written. Values with no conversion to String raise
    ''' InvalidCastException, which the Catch reports, and nothing is written.
    ''' </summary>
    Private Sub PrefSetObjectValueIntern(ByVal PrefPath As String, ByVal value As Object, ByVal userID As System.Guid)
        Try
            If value Is Nothing Then
                Exit Sub
            End If

            Dim objValue As Act.Shared.Config.Value
            objValue = oActApp.ActFramework.Preferences.UserPreferencesDB.GetUserPreference(PrefPath, userID)

            Dim oldValue As String
            Dim newValue As String
            If Not objValue Is Nothing Then
                oldValue = CType(CType(objValue.GetObjectValue, Object), String)
            Else
                ' With no stored entry oldValue stays Nothing, which String.Compare orders before
                ' any string including "", so the first write of a value always happens.
                oldValue = Nothing
            End If

            newValue = CType(value, String)

            If String.Compare(newValue, oldValue) <> 0 Then
                oActApp.ActFramework.Preferences.UserPreferences.SetObjectValue(PrefPath, value, userID)
            End If
        Catch ex As Exception
            MsgBox("Fehler in PrefManagerDB.PrefSetObjectValueIntern()" & vbCrLf & vbCrLf & ex.ToString)
        End Try
    End Sub

#End Region

#Region "Lesen"
    ''' <summary>
    ''' Returns "" when there is no entry or its value is Nothing, reassembles chunked long strings,
    ''' and otherwise returns the stored value converted to text. If a framework call throws, it
    ''' records the message and returns Nothing, not "".
    ''' </summary>
    Public Function PrefGetString(ByVal PrefPath As String, ByVal userID As System.Guid) As String
        Try
            Dim oUserPref As Act.Shared.Config.Value

            Try
                oUserPref = oActApp.ActFramework.Preferences.UserPreferencesDB.GetUserPreference(PrefPath, userID)
                If oUserPref Is Nothing Then
                    Return String.Empty
                End If

                ' Stored Char arrays become their text here; a stored Integer or Boolean becomes
                ' its text form instead.
                Dim longStringInfo As String = CType(CType(oUserPref.GetObjectValue, Object), String)

                If longStringInfo Is Nothing Then
                    Return String.Empty
                Else
                    If longStringInfo.StartsWith(LONGSTRING_START) And longStringInfo.EndsWith(LONGSTRING_END) Then
                        Return PrefGetLongString(PrefPath, longStringInfo, userID)
                    Else
                        Return longStringInfo
                    End If
                End If
            Catch ex As Exception
                ErrorManager.SetError(ex.Message)
                Return Nothing
            End Try

        Catch ex As Exception
            MsgBox("Fehler in PrefManagerDB.PrefGetString()" & vbCrLf & vbCrLf & ex.ToString)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' For the header "!&lt;longstring&gt;0,1,2&lt;/longstring&gt;" the text between the markers is
    ''' "0,1,2", and the result is PrefGetString of PrefPath/0, PrefPath/1 and PrefPath/2 joined in
    ''' that order. A missing chunk is recorded and skipped, so the result is shorter instead of
    ''' failing.
    ''' </summary>
    Private Function PrefGetLongString(ByVal PrefPath As String, ByVal longStringInfo As String, ByVal userID As System.Guid) As String
        Try
            If Not (longStringInfo.StartsWith(LONGSTRING_START) And longStringInfo.EndsWith(LONGSTRING_END)) Then
                ErrorManager.SetError("PrefGetLongString wurde mit einer falschen longStringInfo aufgerufen.")
                Return String.Empty
            End If

            Dim i As Integer
            Dim result As String = String.Empty
            Dim tmp As String
            Dim tmpPath As String

            tmp = longStringInfo.Substring(LONGSTRING_START.Length, longStringInfo.Length - LONGSTRING_START.Length - LONGSTRING_END.Length)
            Dim keys() As String = tmp.Split(","c)
            For i = 0 To keys.Length - 1
                tmpPath = String.Concat(PrefPath, PATH_SEPARATOR, keys(i))
                ' Existence is checked for the current framework user, while the chunk is then
                ' read for userID.
                If PrefExist(tmpPath) Then
                    result &= PrefGetString(tmpPath, userID)
                Else
                    ErrorManager.SetError(String.Concat("Pref """, tmpPath, """ existiert nicht!"))
                End If
            Next
            Return result

        Catch ex As Exception
            MsgBox("Fehler in PrefManagerDB.PrefGetLongString()" & vbCrLf & vbCrLf & ex.ToString)
            Return String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Returns Nothing when the entry is missing, holds Nothing, or is not a stringarray header,
    ''' recording an error in the last two cases. An empty header gives a zero-length array because
    ''' empty keys are dropped by the split; a missing element yields "" in its slot and records an
    ''' error.
    ''' </summary>
    Public Function PrefGetStringArray(ByVal PrefPath As String, ByVal userID As System.Guid) As String()
        Try
            Dim i As Integer
            Dim oUserPref As Act.Shared.Config.Value
            Dim arrayInfoTmp As String
            Dim keys() As String
            Dim tmpPath As String
            Dim arrayInfo As String
            Dim result() As String

            Try
                oUserPref = oActApp.ActFramework.Preferences.UserPreferencesDB.GetUserPreference(PrefPath, userID)
                If oUserPref Is Nothing Then
                    Return Nothing
                End If

                arrayInfo = CType(CType(oUserPref.GetObjectValue, Object), String)

                If arrayInfo Is Nothing Then
                    ErrorManager.SetError(String.Concat("Kein Array bei PrefPath=""", PrefPath, """ gefunden!"))
                    Return Nothing
                Else
                    If Not (arrayInfo.StartsWith(STRINGARRAY_START) And arrayInfo.EndsWith(STRINGARRAY_END)) Then
                        ErrorManager.SetError(String.Concat("Kein Array bei PrefPath=""", PrefPath, """ gefunden!"))
                        Return Nothing
                    End If

                    arrayInfoTmp = arrayInfo.Substring(STRINGARRAY_START.Length, arrayInfo.Length - STRINGARRAY_START.Length - STRINGARRAY_END.Length)
                    keys = arrayInfoTmp.Split(New Char() {","c}, StringSplitOptions.RemoveEmptyEntries)
                    ' With zero keys the bounds are 0 To -1, an empty array rather than Nothing.
                    ReDim result(0 To keys.Length - 1)
                    For i = 0 To keys.Length - 1
                        tmpPath = String.Concat(PrefPath, PATH_SEPARATOR, keys(i))
                        If PrefExist(tmpPath) Then
                            ' Elements are read through PrefGetString, so an element stored as
                            ' chunks comes back reassembled.
                            result(i) = PrefGetString(tmpPath, userID)
                        Else
                            result(i) = String.Empty
                            ErrorManager.SetError(String.Concat("Pref """, tmpPath, """ existiert nicht!"))
                        End If
                    Next
                    Return result
                End If

            Catch ex As Exception
                ErrorManager.SetError(ex.Message)
                Return Nothing
            End Try

        Catch ex As Exception
            MsgBox("Fehler in PrefManagerDB.PrefGetStringArray()" & vbCrLf & vbCrLf & ex.ToString)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Same flow as PrefGetStringArray, but elements are read through PrefGetObject and a missing
    ''' element becomes Nothing. The result is always an Object(), so an array saved as Integer()
    ''' does not come back as Integer().
    ''' </summary>
    Public Function PrefGetObjectArray(ByVal PrefPath As String, ByVal userID As System.Guid) As Object()
        Try
            Dim i As Integer
            Dim oUserPref As Act.Shared.Config.Value
            Dim arrayInfoTmp As String
            Dim keys() As String
            Dim tmpPath As String
            Dim arrayInfo As String
            Dim result() As Object

            Try
                oUserPref = oActApp.ActFramework.Preferences.UserPreferencesDB.GetUserPreference(PrefPath, userID)
                If oUserPref Is Nothing Then
                    Return Nothing
                End If

                arrayInfo = CType(CType(oUserPref.GetObjectValue, Object), String)

                If arrayInfo Is Nothing Then
                    ErrorManager.SetError(String.Concat("Kein Array bei PrefPath=""", PrefPath, """ gefunden!"))
                    Return Nothing
                Else
                    If Not (arrayInfo.StartsWith(ARRAY_START) And arrayInfo.EndsWith(ARRAY_END)) Then
                        ErrorManager.SetError(String.Concat("Kein Array bei PrefPath=""", PrefPath, """ gefunden!"))
                        Return Nothing
                    End If

                    arrayInfoTmp = arrayInfo.Substring(ARRAY_START.Length, arrayInfo.Length - ARRAY_START.Length - ARRAY_END.Length)
                    keys = arrayInfoTmp.Split(New Char() {","c}, StringSplitOptions.RemoveEmptyEntries)
                    ReDim result(0 To keys.Length - 1)
                    For i = 0 To keys.Length - 1
                        tmpPath = String.Concat(PrefPath, PATH_SEPARATOR, keys(i))
                        If PrefExist(tmpPath) Then
                            result(i) = PrefGetObject(tmpPath, userID)
                        Else
                            result(i) = Nothing
                            ErrorManager.SetError(String.Concat("Pref """, tmpPath, """ existiert nicht!"))
                        End If
                    Next
                    Return result
                End If

            Catch ex As Exception
                ErrorManager.SetError(ex.Message)
                Return Nothing
            End Try

        Catch ex As Exception
            MsgBox("Fehler in PrefManagerDB.PrefGetObjectArray()" & vbCrLf & vbCrLf & ex.ToString)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Returns 0 when the entry is missing or holds something other than an Integer, e.g. text "5"
    ''' stored as a Char array. After the Catch the function ends without a Return, so an exception
    ''' also gives 0.
    ''' </summary>
    Public Function PrefGetInteger(ByVal PrefPath As String, ByVal userID As System.Guid) As Integer
        Try
            Dim oUserPref As Act.Shared.Config.Value

            oUserPref = oActApp.ActFramework.Preferences.UserPreferencesDB.GetUserPreference(PrefPath, userID)

            Dim result As Integer

            If oUserPref IsNot Nothing AndAlso TypeOf (oUserPref.GetObjectValue) Is Integer Then
                result = CType(oUserPref.GetObjectValue, Integer)
            End If
            Return result
        Catch ex As Exception
            MsgBox("Fehler in PrefManagerDB.PrefGetInteger()" & vbCrLf & vbCrLf & ex.ToString)
        End Try
    End Function

    ''' <summary>
    ''' Returns False when the entry is missing, holds a non-Boolean, or an exception occurs,
    ''' because the Catch ends without a Return.
    ''' </summary>
    Public Function PrefGetBool(ByVal PrefPath As String, ByVal userID As System.Guid) As Boolean
        Try
            Dim oUserPref As Act.Shared.Config.Value
            oUserPref = oActApp.ActFramework.Preferences.UserPreferencesDB.GetUserPreference(PrefPath, userID)

            Dim result As Boolean

            If oUserPref IsNot Nothing AndAlso TypeOf (oUserPref.GetObjectValue) Is Boolean Then
                result = CType(oUserPref.GetObjectValue, Boolean)
            End If
            Return result
        Catch ex As Exception
            MsgBox("Fehler in PrefManagerDB.PrefGetBool()" & vbCrLf & vbCrLf & ex.ToString)
        End Try
    End Function

    ''' <summary>
    ''' Reverse of PrefSetObject. A stored Char array is turned into text and tested for the
    ''' longstring, stringarray and array headers in that order; a match is expanded, otherwise the
    ''' plain String is returned. Values of any other stored type, such as Integer or Boolean, are
    ''' returned unchanged, so a string written earlier comes back as String, not Char().
    ''' </summary>
    Public Function PrefGetObject(ByVal PrefPath As String, ByVal userID As System.Guid) As Object
        Try
            Dim oUserPref As Act.Shared.Config.Value
            oUserPref = oActApp.ActFramework.Preferences.UserPreferencesDB.GetUserPreference(PrefPath, userID)

            If oUserPref Is Nothing Then
                Return Nothing
            End If

            If TypeOf (oUserPref.GetObjectValue) Is Char() Then
                Dim tmp As String = CType(CType(oUserPref.GetObjectValue, Object), String)
                If tmp Is Nothing Then
                    Return oUserPref.GetObjectValue
                Else
                    If tmp.StartsWith(LONGSTRING_START) And tmp.EndsWith(LONGSTRING_END) Then
                        Return PrefGetLongString(PrefPath, tmp, userID)
                    Else
                        If tmp.StartsWith(STRINGARRAY_START) And tmp.EndsWith(STRINGARRAY_END) Then
                            ' The array readers fetch the entry again by path and parse the header
                            ' themselves, rather than using tmp.
                            Return PrefGetStringArray(PrefPath, userID)
                        Else
                            If tmp.StartsWith(ARRAY_START) And tmp.EndsWith(ARRAY_END) Then
                                Return PrefGetObjectArray(PrefPath, userID)
                            Else
                                Return tmp
                            End If
                        End If
                    End If
                End If
            Else
                Return oUserPref.GetObjectValue
            End If
        Catch ex As Exception
            MsgBox("Fehler in PrefManagerDB.PrefGetObject()" & vbCrLf & vbCrLf & ex.ToString)
            Return Nothing
        End Try
    End Function

#End Region

#Region "Pref vorhanden?"

    ''' <summary>
    ''' Checks for the framework's current user regardless of the user a caller reads or writes for.
    ''' An exception inside records the message and returns False; the outer Catch also ends without
    ''' a Return and so yields False.
    ''' </summary>
    Public Function PrefExist(ByVal PrefPath As String) As Boolean
        Try
            Try
                Dim userID As Guid = oActApp.ActFramework.CurrentUser.ID
                Dim oUserPref As Act.Shared.Config.Value
                oUserPref = oActApp.ActFramework.Preferences.UserPreferencesDB.GetUserPreference(PrefPath, userID)
                Return (Not (oUserPref Is Nothing))
            Catch ex As Exception
                ErrorManager.SetError(ex.Message)
                Return False
            End Try
        Catch ex As Exception
            MsgBox("Fehler in PrefManagerDB.PrefExist()" & vbCrLf & vbCrLf & ex.ToString)
        End Try
    End Function

#End Region

#Region "Pref löschen"

    ''' <summary>
    ''' With RemoveCompleteHive each value key below PrefPath is removed recursively, depth first,
    ''' before PrefPath itself; for "Foo" with chunks Foo/0 and Foo/1 the order is Foo/0, Foo/1,
    ''' then Foo. Children are only visited when PrefPath itself has an entry, and every header this
    ''' class writes sits at the parent path, so its chunks and elements are reached through it.
    ''' </summary>
    Public Sub PrefRemove(ByVal PrefPath As String, ByVal RemoveCompleteHive As Boolean)
        Try
            Dim i As Integer
            Dim oHive As Act.Shared.Config.Key
            Dim values() As String

            If PrefExist(PrefPath) Then
                If RemoveCompleteHive Then
                    oHive = oActApp.ActFramework.Preferences.UserPreferencesDB.GetUserPreferenceHive(PrefPath, oActApp.ActFramework.CurrentUser.ID)
                    values = oHive.GetValueKeys
                    For i = 0 To values.Length - 1
                        ' The child path is the hive's Name, the separator and the key; passing
                        ' True descends into deeper levels, e.g. chunks of a long string inside an
                        ' array element.
                        PrefRemove(String.Concat(oHive.Name, PATH_SEPARATOR, values(i)), True)
                    Next
                End If
                oActApp.ActFramework.Preferences.UserPreferences.RemoveDBPreference(PrefPath)
            End If

        Catch ex As Exception
            MsgBox("Fehler in PrefManagerDB.PrefRemove()" & vbCrLf & vbCrLf & ex.ToString)
        End Try
    End Sub
#End Region

#Region "ComplexObjects"

    ''' <summary>
    ''' SaveStandard uses each property's StandardMode, SaveGlobal its GlobalMode, and SaveAllGlobal
    ''' stores every selected property as GlobalPref.
    ''' </summary>
    Public Enum SaveMode
        SaveStandard
        SaveGlobal
        SaveAllGlobal
    End Enum

    ''' <summary>
    ''' LoadDefaults assigns the attribute defaults without reading storage; LoadNormal reads stored
    ''' values after checking the class header.
    ''' </summary>
    Public Enum LoadMode
        LoadNormal
        LoadDefaults
    End Enum

    ''' <summary>
    ''' Persists obj below PrefPath: a class header at PrefPath, then each selected property at
    ''' PrefPath/PropertyName. Types without a PrefClassAttribute, and a Nothing obj, write nothing.
    ''' </summary>
    Public Sub saveComplexObject(ByVal PrefPath As String, ByVal obj As Object, ByVal userID As System.Guid, ByVal oSaveMode As SaveMode, ByVal oSyncPriority As PrefOptionAttribute.SyncType)
        Try
            If obj Is Nothing Then
                Exit Sub
            End If

            Dim TypeOfObject As Type = obj.GetType
            Dim attributes() As Object = TypeOfObject.GetCustomAttributes(GetType(PrefClassAttribute), False)
            If attributes Is Nothing OrElse attributes.Length < 1 Then
                'Klasse kann nicht gesichert werden
                Exit Sub

            End If

            Dim oClassAttribute As PrefClassAttribute
            oClassAttribute = TryCast(attributes(0), PrefClassAttribute)
            If oClassAttribute Is Nothing Then
                Exit Sub
            End If

            ' The header is "TypeName Version", e.g. type Settings with version 3 gives "Settings
            ' 3". It is always a StandardPref, whatever the save mode, and checkPref parses it
            ' back before loading.
            PrefSetString(PrefPath, TypeOfObject.Name & " " & oClassAttribute.PrefClassVersion, userID, PrefOptionAttribute.PrefType.StandardPref)

            ' GetProperties returns the public properties; only those carrying a
            ' PrefOptionAttribute are persisted.
            Dim arProps() As Reflection.PropertyInfo = TypeOfObject.GetProperties()
            Dim prop As Reflection.PropertyInfo
            Dim i As Integer
            Dim oPrefAttribute As PrefOptionAttribute
            Dim objValue As Object

            For i = 0 To arProps.Length - 1
                prop = arProps(i)
                attributes = prop.GetCustomAttributes(GetType(PrefOptionAttribute), False)
                If attributes Is Nothing OrElse attributes.Length < 1 Then
                    Continue For
                End If
                oPrefAttribute = TryCast(attributes(0), PrefOptionAttribute)
                If oPrefAttribute Is Nothing Then
                    Continue For
                End If

                ' Readability is checked before the sync filter, so an unreadable attributed
                ' property shows the message even when its priority would not have been saved.
                If prop.CanRead Then
                    objValue = prop.GetValue(obj, Nothing)

                    ' Bit test: with SyncPriority 3 and a requested value of 2, 3 And 2 = 2, so
                    ' the property is saved; requesting 4 gives 0 and skips it. A requested value
                    ' of 0 saves no property.
                    If (oPrefAttribute.SyncPriority And oSyncPriority) <> 0 Then '0 ist nie Bestandteil von einem anderen Wert
                        Select Case oSaveMode
                            Case SaveMode.SaveStandard
                                Select Case oPrefAttribute.StandardMode
                                    Case PrefOptionAttribute.PrefType.StandardPref
                                        PrefSetObject(PrefPath & PATH_SEPARATOR & prop.Name, objValue, userID, PrefOptionAttribute.PrefType.StandardPref)
                                    Case PrefOptionAttribute.PrefType.GlobalPref
                                        PrefSetObject(PrefPath & PATH_SEPARATOR & prop.Name, objValue, userID, PrefOptionAttribute.PrefType.GlobalPref)
                                    Case PrefOptionAttribute.PrefType.PrivatePref
                                        PrefSetObject(PrefPath & PATH_SEPARATOR & prop.Name, objValue, userID, PrefOptionAttribute.PrefType.PrivatePref)
                                    ' A property whose mode is NoSyncPref is skipped in this save
                                    ' mode.
                                    Case PrefOptionAttribute.PrefType.NoSyncPref
                                        'Nothing to do
                                    Case Else
                                        'Nichts zu tun
                                End Select
                            Case SaveMode.SaveGlobal
                                Select Case oPrefAttribute.GlobalMode
                                    Case PrefOptionAttribute.PrefType.StandardPref
                                        PrefSetObject(PrefPath & PATH_SEPARATOR & prop.Name, objValue, userID, PrefOptionAttribute.PrefType.StandardPref)
                                    Case PrefOptionAttribute.PrefType.GlobalPref
                                        PrefSetObject(PrefPath & PATH_SEPARATOR & prop.Name, objValue, userID, PrefOptionAttribute.PrefType.GlobalPref)
                                    Case PrefOptionAttribute.PrefType.PrivatePref
                                        PrefSetObject(PrefPath & PATH_SEPARATOR & prop.Name, objValue, userID, PrefOptionAttribute.PrefType.PrivatePref)
                                    Case PrefOptionAttribute.PrefType.NoSyncPref
                                        'Nothing to do
                                    Case Else
                                        'Nichts zu tun
                                End Select
                            Case SaveMode.SaveAllGlobal
                                ' Ignores both StandardMode and GlobalMode but still honours the
                                ' sync filter above.
                                PrefSetObject(PrefPath & PATH_SEPARATOR & prop.Name, objValue, userID, PrefOptionAttribute.PrefType.GlobalPref)
                        End Select
                    End If
                Else
                    MsgBox(String.Format(ResPreferences.PropertyNotReadable, arProps(i).Name), MsgBoxStyle.OkOnly)
                End If
            Next i
        Catch ex As Exception
            MsgBox("Fehler in PrefManagerDB.saveComplexObject()" & vbCrLf & vbCrLf & ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Fills the writable attributed properties of oTarget either from their declared defaults or
    ''' from the values saved by saveComplexObject under PrefPath. A Nothing target is left alone.
    ''' </summary>
    Public Sub loadComplexObject(ByVal PrefPath As String, ByRef oTarget As Object, ByVal userID As System.Guid, ByVal oLoadMode As LoadMode, ByVal oSyncPriority As PrefOptionAttribute.SyncType)
        Try
            If oTarget Is Nothing Then
                Exit Sub
            End If

            Dim attributes() As Object
            Dim arProps() As Reflection.PropertyInfo
            Dim i As Integer
            Dim oPrefAttribute As PrefOptionAttribute
            Dim objValue As Object

            ' The defaults branch neither checks the header nor reads storage.
            If oLoadMode = LoadMode.LoadDefaults Then
                arProps = oTarget.GetType.GetProperties()

                For i = 0 To arProps.Length - 1
                    attributes = arProps(i).GetCustomAttributes(GetType(PrefOptionAttribute), False)
                    If attributes Is Nothing OrElse attributes.Length < 1 Then
                        Continue For
                    End If
                    oPrefAttribute = TryCast(attributes(0), PrefOptionAttribute)
                    If oPrefAttribute Is Nothing Then
                        Continue For
                    End If

                    ' Properties outside the requested priorities keep their current values.
                    If (oPrefAttribute.SyncPriority And oSyncPriority) = 0 Then '0 ist nie Bestandteil von einem anderen Wert
                        Continue For
                    End If

                    objValue = oPrefAttribute.DefaultValue

                    If arProps(i).CanWrite Then
                        Try
                            arProps(i).SetValue(oTarget, objValue, Nothing)
                        Catch ex As Exception
                            MsgBox(ex.Message)
                        End Try
                    Else
                        MsgBox(String.Format(ResPreferences.PropertyNotWritable, arProps(i).Name), MsgBoxStyle.OkOnly)
                    End If
                Next i
            Else
                ' LoadNormal needs a header matching the target's type name and version; on a
                ' missing or different header it returns without touching the target, not even
                ' applying defaults.
                If Not checkPref(PrefPath, userID, oTarget.GetType) Then
                    Exit Sub
                End If
                arProps = oTarget.GetType.GetProperties()

                For i = 0 To arProps.Length - 1
                    attributes = arProps(i).GetCustomAttributes(GetType(PrefOptionAttribute), False)
                    If attributes Is Nothing OrElse attributes.Length < 1 Then
                        Continue For
                    End If
                    oPrefAttribute = TryCast(attributes(0), PrefOptionAttribute)
                    If oPrefAttribute Is Nothing Then
                        Continue For
                    End If

                    If (oPrefAttribute.SyncPriority And oSyncPriority) <> 0 Then
                        ' PrefGetObject yields a String, String(), Object() or the stored raw
                        ' type, which SetValue must be able to assign to the property.
                        objValue = PrefGetObject(PrefPath & PATH_SEPARATOR & arProps(i).Name, userID)

                        ' Missing values, and values matched by the String.Empty test below, fall
                        ' back to the attribute's DefaultValue.
                        If objValue Is Nothing Then
                            objValue = oPrefAttribute.DefaultValue
                        ElseIf TypeOf objValue Is String AndAlso CType(objValue, String) Is String.Empty Then
                            objValue = oPrefAttribute.DefaultValue
                        End If

                        If arProps(i).CanWrite Then
                            ' A failing SetValue, e.g. when the value's type does not fit the
                            ' property, is shown and the loop moves on to the next property.
                            Try
                                arProps(i).SetValue(oTarget, objValue, Nothing)
                            Catch ex As Exception
                                MsgBox(ex.Message)
                            End Try
                        Else
                            MsgBox(String.Format(ResPreferences.PropertyNotWritable, arProps(i).Name), MsgBoxStyle.OkOnly)
                        End If
                    End If
                Next i
            End If
        Catch ex As Exception
            MsgBox("Fehler in PrefManagerDB.loadComplexObject()" & vbCrLf & vbCrLf & ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Returns True only when the header at PrefPath names oType's short Name and the version of
    ''' its PrefClassAttribute. For "Settings 3" the first space is at index 8, giving typeName
    ''' "Settings" and version "3"; everything after the first space counts as version. A missing
    ''' header, a space at index 0 or no space at all, or an exception gives False.
    ''' </summary>
    Private Function checkPref(ByVal PrefPath As String, ByVal userID As System.Guid, ByVal oType As Type) As Boolean
        Try
            If PrefExist(PrefPath) Then
                Dim value As String = PrefGetString(PrefPath, userID)
                Dim typeName As String
                Dim version As String
                Dim attributes() As Object
                Dim classAttribute As PrefClassAttribute

                If Not value Is Nothing AndAlso value.IndexOf(" "c) > 0 Then
                    typeName = value.Substring(0, value.IndexOf(" "c))
                    version = value.Substring(value.IndexOf(" "c) + 1, value.Length - value.IndexOf(" "c) - 1)

                    If typeName = oType.Name Then
                        attributes = oType.GetCustomAttributes(GetType(PrefClassAttribute), False)
                        If Not attributes Is Nothing AndAlso attributes.Length >= 1 Then
                            classAttribute = TryCast(attributes(0), PrefClassAttribute)

                            If Not classAttribute Is Nothing AndAlso version = classAttribute.PrefClassVersion Then
                                Return True
                            End If
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            MsgBox("Fehler in PrefManagerDB.checkPref()" & vbCrLf & vbCrLf & ex.ToString)
        End Try
        Return False
    End Function

#End Region

End Class
