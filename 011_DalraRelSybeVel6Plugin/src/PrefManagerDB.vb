''' <summary>
''' Stores and reads typed settings in the Act! framework's database-backed user preferences, keyed
''' by slash-separated paths and a user ID. Writes funnel through PrefSetObject, which dispatches by
''' runtime type to the string, string-array and object-array writers; these all end in
''' PrefSetObjectValue, which picks the Act! write call by preference type. Strings over 5000
''' characters and arrays are stored as numbered child preferences under the path, plus a marker
''' string at the path itself that lists the child indexes, and PrefGetObject and the typed getters
''' recognise those markers to rebuild the value. saveComplexObject and loadComplexObject apply this
''' to each property tagged with PrefOptionAttribute, guarded by a "TypeName Version" header that
''' checkPref must match before stored values are loaded. Recoverable read failures are recorded on
''' the shared error manager, while exceptions caught in the outer handlers are shown through
''' MSGlobal.ErrorMsgBox.
''' </summary>
Public Class PrefManagerDB
    Implements IHasErrorManager

    ''' <summary>
    ''' Framework whose Preferences.UserPreferences and UserPreferencesDB objects every read, write,
    ''' existence check and removal in this class goes through, and whose CurrentUser.ID is used by
    ''' PrefExist and PrefRemove.
    ''' </summary>
    Private oActFramework As Act.Framework.ActFramework
    ''' <summary>
    ''' Created once in the constructor; read failures in the getters and existence checks report
    ''' here through SetError instead of showing a message box.
    ''' </summary>
    Private oErrorManager As IErrorManager

    ''' <summary>
    ''' Chooses in loadComplexObject whether properties get their attribute defaults without
    ''' touching the store (LoadDefaults) or are read from stored preferences (LoadNormal).
    ''' </summary>
    Public Enum LoadMode
        LoadNormal
        LoadDefaults
    End Enum
    ''' <summary>
    ''' Chooses in saveComplexObject which preference type each property is written as: the
    ''' attribute's StandardMode, its GlobalMode, or GlobalPref for every property.
    ''' </summary>
    Public Enum SaveMode
        SaveStandard
        SaveGlobal
        SaveAllGlobal
    End Enum

    ''' <summary>
    ''' Joins a parent path to child names, for example "Root" and chunk 0 give "Root/0", and "Root"
    ''' and property Width give "Root/Width".
    ''' </summary>
    Public Const PATH_SEPARATOR As String = "/"

    ''' <summary>
    ''' A long string's parent preference holds LONGSTRING_START, the comma-separated chunk indexes,
    ''' then LONGSTRING_END, for example "!&lt;longstring&gt;0,1,2&lt;/longstring&gt;".
    ''' </summary>
    Public Const LONGSTRING_START As String = "!<longstring>"
    Public Const LONGSTRING_END As String = "</longstring>"

    ''' <summary>
    ''' Marker pair around the index list stored at the path of a String array; each element lives
    ''' at path/index and is written through PrefSetString, so it may itself be split into chunks.
    ''' </summary>
    Public Const STRINGARRAY_START As String = "!<stringarray>"
    Public Const STRINGARRAY_END As String = "</stringarray>"

    ''' <summary>
    ''' Marker pair around the index list stored at the path of any other array; each element lives
    ''' at path/index and is written through PrefSetObject, so nested arrays get their own marker.
    ''' </summary>
    Public Const ARRAY_START As String = "!<array>"
    Public Const ARRAY_END As String = "</array>"

    ''' <summary>
    ''' Exposes the manager that collects non-fatal errors from reads, so callers can inspect what
    ''' went wrong after a getter returned Nothing, an empty string or a partial array.
    ''' </summary>
    Public ReadOnly Property ErrorManager() As IErrorManager Implements IHasErrorManager.ErrorManager
        Get
            Return oErrorManager
        End Get
    End Property

#Region " Constructor "

    ''' <summary>
    ''' Only keeps the given framework reference; no preference is read or written here, so the
    ''' object is ready for use as soon as construction returns.
    ''' </summary>
    Public Sub New(ByRef ActFramework As Act.Framework.ActFramework)
        Try
            oActFramework = ActFramework
            Try
                ' The field is always Nothing on a new instance, so this branch always runs and
                ' labels the manager with the runtime type's full name; an exception from
                ' ErrorManager's constructor is swallowed and leaves the field Nothing.
                If (oErrorManager Is Nothing) Then
                    oErrorManager = New ErrorManager("Class: " & Me.GetType.FullName)
                End If
            Catch ex As Exception

            End Try
        Catch ex As Exception
            MSGlobal.ErrorMsgBox(ex)
        End Try
    End Sub

#End Region


#Region "Preference Funktionen"

    ''' <summary>
    ''' Writes a string either as one Char() value or, above 5000 characters, as numbered chunk
    ''' preferences plus a LONGSTRING marker at PrefPath; PrefGetString and PrefGetObject undo the
    ''' split.
    ''' </summary>
    Public Sub PrefSetString(ByVal PrefPath As String, ByVal Value As String, ByVal userID As Guid, ByVal PrefType As PrefOptionAttribute.PrefType)
        Try
            If (PrefType = PrefOptionAttribute.PrefType.NoSyncPref) Then
                Exit Sub
            End If

            ' A Nothing argument is stored the same way as an empty string, so reading it back
            ' gives String.Empty and never Nothing.
            If String.IsNullOrEmpty(Value) Then
                Value = String.Empty
            End If

            'global Preferences sollen überschrieben werden
            Select Case PrefType
                ' For a global preference the whole existing hive, including chunks or elements
                ' left from an earlier longer value, is removed before the new value is written.
                Case PrefOptionAttribute.PrefType.GlobalPref
                    PrefRemove(PrefPath, True)
            End Select

            ' Exactly 5000 characters still goes into a single value; only 5001 and more are
            ' split.
            If Value.Length <= 5000 Then
                PrefSetStringValue(PrefPath, Value, userID, PrefType)
            Else
                'Bei ACT dürfen die einzelnen Preference-Strings nur eine Länge von 5000 Zeichen haben
                'daher muss hier der String aufgeteilt werden.
                Dim charArray As Char()
                Dim i As Integer
                Dim index As Integer
                Dim longStringInfo As String


                longStringInfo = LONGSTRING_START
                i = 0
                index = 0
                ' Worked example: with 12000 characters the loop writes chunk 0 (characters
                ' 0-4999), chunk 1 (5000-9999) and chunk 2 (the last 2000), ending with i = 3 and
                ' longStringInfo "!<longstring>0,1,2,".
                Do While index <= Value.Length - 1
                    longStringInfo &= i.ToString & ","
                    If Value.Length - index >= 5000 Then
                        charArray = Value.ToCharArray(index, 5000)
                        ' Chunks are written straight to PrefSetObjectValue as Char() and not
                        ' through PrefSetString, so a chunk is never checked or split again.
                        PrefSetObjectValue(PrefPath & PATH_SEPARATOR & i.ToString, charArray, userID, PrefType)
                        index += 5000
                    Else
                        charArray = Value.ToCharArray(index, Value.Length - index)
                        PrefSetObjectValue(PrefPath & PATH_SEPARATOR & i.ToString, charArray, userID, PrefType)
                        index = Value.Length
                    End If
                    i += 1
                Loop
                ' Drops the trailing comma left by the loop, so "0,1,2," becomes "0,1,2" before
                ' the end marker is appended.
                longStringInfo = longStringInfo.TrimEnd(","c)
                longStringInfo &= LONGSTRING_END

                ' The marker needs about 5 characters per chunk, so it only exceeds 5000
                ' characters for strings of several million characters; the write is still
                ' attempted after the warning.
                If longStringInfo.Length > 5000 Then
                    MsgBox("Unerwarteter Fehler: LongStringInfo ist länger als 5000 Zeichen. Wahrscheinlich wird beim Schreiben der Preference ein Fehler auftreten.")
                End If
                Try
                    ' The marker replaces the value at PrefPath after all chunks are in place, so
                    ' a reader that finds the marker at this path finds chunks written by this
                    ' call beneath it.
                    PrefSetStringValue(PrefPath, longStringInfo, userID, PrefType)
                Catch ex As Exception
                    MsgBox(ex.ToString)
                End Try
            End If
        Catch ex As Exception
            MSGlobal.ErrorMsgBox(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Writes each element as its own string preference at PrefPath/index and then a STRINGARRAY
    ''' marker listing the indexes at PrefPath; PrefGetStringArray reads them back in index order.
    ''' </summary>
    Public Sub PrefSetStringArray(ByVal PrefPath As String, ByVal stringArray As String(), ByVal userID As Guid, ByVal PrefType As PrefOptionAttribute.PrefType)
        Try
            If (PrefType = PrefOptionAttribute.PrefType.NoSyncPref) Then
                Exit Sub
            End If

            ' A Nothing array is stored as an empty array, giving the marker
            ' "!<stringarray></stringarray>", which PrefGetStringArray reads back as a zero-length
            ' array and not Nothing.
            If stringArray Is Nothing Then
                stringArray = New String(-1) {}
            End If

            'global Preferences sollen überschrieben werden
            Select Case PrefType
                Case PrefOptionAttribute.PrefType.GlobalPref
                    PrefRemove(PrefPath, True)
            End Select

            Dim i As Integer
            Dim stringArrayInfo As String

            '1. Tabelle anlegen
            stringArrayInfo = STRINGARRAY_START
            ' Example: {"a", Nothing, "c"} writes "a" to PrefPath/0, an empty string to PrefPath/1
            ' and "c" to PrefPath/2, and builds "!<stringarray>0,1,2,".
            For i = 0 To stringArray.Length - 1
                stringArrayInfo &= i.ToString & ","
                If Not String.IsNullOrEmpty(stringArray(i)) Then
                    PrefSetString(PrefPath & PATH_SEPARATOR & i.ToString, stringArray(i), userID, PrefType)
                Else
                    PrefSetString(PrefPath & PATH_SEPARATOR & i.ToString, String.Empty, userID, PrefType)
                End If
            Next
            stringArrayInfo = stringArrayInfo.TrimEnd(","c)
            stringArrayInfo &= STRINGARRAY_END

            '2. Startmarker
            If stringArrayInfo.Length > 5000 Then
                MsgBox("Unerwarteter Fehler: ArrayInfo ist länger als 5000 Zeichen. Wahrscheinlich wird beim Schreiben der Preference ein Fehler auftreten.")
            End If

            Try
                ' Written last, after all elements, so the marker only replaces PrefPath once the
                ' elements it lists have been written by this call.
                PrefSetStringValue(PrefPath, stringArrayInfo, userID, PrefType)
            Catch ex As Exception
                MsgBox(ex.ToString)
            End Try
        Catch ex As Exception
            MSGlobal.ErrorMsgBox(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Object-array counterpart of PrefSetStringArray: elements go through PrefSetObject at
    ''' PrefPath/index, so each is stored by its own type, and an ARRAY marker listing the indexes
    ''' is written at PrefPath last.
    ''' </summary>
    Public Sub PrefSetObjectArray(ByVal PrefPath As String, ByVal objectArray As Object(), ByVal userID As Guid, ByVal PrefType As PrefOptionAttribute.PrefType)
        Try
            If (PrefType = PrefOptionAttribute.PrefType.NoSyncPref) Then
                Exit Sub
            End If

            If objectArray Is Nothing Then
                objectArray = New Object(-1) {}
            End If

            'global Preferences sollen überschrieben werden
            Select Case PrefType
                Case PrefOptionAttribute.PrefType.GlobalPref
                    PrefRemove(PrefPath, True)
            End Select

            Dim i As Integer
            Dim arrayInfo As String

            '1. Tabelle anlegen
            arrayInfo = ARRAY_START
            For i = 0 To objectArray.Length - 1
                arrayInfo &= i.ToString & ","
                ' A Nothing element makes PrefSetObject return without writing, yet its index
                ' still appears in the marker, so on reading PrefGetObjectArray finds no
                ' preference there, leaves Nothing in that slot and records an error.
                PrefSetObject(PrefPath & PATH_SEPARATOR & i.ToString, objectArray(i), userID, PrefType)
            Next
            arrayInfo = arrayInfo.TrimEnd(","c)
            arrayInfo &= ARRAY_END

            '2. Startmarker
            If arrayInfo.Length > 5000 Then
                MsgBox("Unerwarteter Fehler: ArrayInfo ist länger als 5000 Zeichen. Wahrscheinlich wird beim Schreiben der Preference ein Fehler auftreten.")
            End If

            Try
                PrefSetStringValue(PrefPath, arrayInfo, userID, PrefType)
            Catch ex As Exception
                MsgBox(ex.ToString)
            End Try

        Catch ex As Exception
            MSGlobal.ErrorMsgBox(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Hands the boxed integer to PrefSetObject, which stores it unchanged as a scalar, so
    ''' PrefGetInteger later sees an Integer and not a string.
    ''' </summary>
    Public Sub PrefSetInteger(ByVal PrefPath As String, ByVal value As Integer, ByVal userID As Guid, ByVal PrefType As PrefOptionAttribute.PrefType)
        Try
            If (PrefType = PrefOptionAttribute.PrefType.NoSyncPref) Then
                Exit Sub
            End If

            PrefSetObject(PrefPath, value, userID, PrefType)

        Catch ex As Exception
            MSGlobal.ErrorMsgBox(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Hands the boxed Boolean to PrefSetObject, which stores it unchanged as a scalar so that
    ''' PrefGetBool's type test succeeds on reading.
    ''' </summary>
    Public Sub PrefSetBool(ByVal PrefPath As String, ByVal value As Boolean, ByVal userID As Guid, ByVal PrefType As PrefOptionAttribute.PrefType)
        Try
            If (PrefType = PrefOptionAttribute.PrefType.NoSyncPref) Then
                Exit Sub
            End If

            PrefSetObject(PrefPath, value, userID, PrefType)
        Catch ex As Exception
            MSGlobal.ErrorMsgBox(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Central writer that every typed setter and saveComplexObject use; it picks the storage
    ''' layout from the value's runtime type.
    ''' </summary>
    Public Sub PrefSetObject(ByVal PrefPath As String, ByVal value As Object, ByVal userID As Guid, ByVal PrefType As PrefOptionAttribute.PrefType)
        Try
            If (PrefType = PrefOptionAttribute.PrefType.NoSyncPref) Then
                Exit Sub
            End If

            'global Preferences sollen überschrieben werden
            Select Case PrefType
                Case PrefOptionAttribute.PrefType.GlobalPref
                    PrefRemove(PrefPath, True)
            End Select

            ' This check comes after the global removal, so passing Nothing with GlobalPref
            ' deletes an existing global preference and writes nothing in its place.
            If value Is Nothing Then
                Exit Sub
            End If

            ' String() is tested before the general array case so string arrays get the
            ' STRINGARRAY layout, whose elements are stored as strings and may be chunked.
            If TypeOf value Is String() Then
                PrefSetStringArray(PrefPath, TryCast(value, String()), userID, PrefType)
            ElseIf value.GetType.IsArray Then
                Dim objArr As Object() = TryCast(value, Object())
                If objArr Is Nothing Then
                    ' Arrays that are not Object(), such as Integer(), are copied element by
                    ' element into a boxed Object() of the same length, for example {1, 2} becomes
                    ' Object(){1, 2}.
                    objArr = New Object(DirectCast(value, Array).Length - 1) {}
                    DirectCast(value, Array).CopyTo(objArr, 0)
                End If
                PrefSetObjectArray(PrefPath, objArr, userID, PrefType)
            ElseIf TypeOf value Is String Then
                PrefSetString(PrefPath, TryCast(value, String), userID, PrefType)
            Else
                ' Any other value, such as an Integer, Boolean or Date, is stored as it is,
                ' keeping its type for PrefGetInteger, PrefGetBool or PrefGetObject.
                PrefSetObjectValue(PrefPath, value, userID, PrefType)
            End If
        Catch ex As Exception
            MSGlobal.ErrorMsgBox(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Stores a string as a Char() copy; PrefGetObject treats only Char() values as strings to be
    ''' checked for markers, so strings are written in this form.
    ''' </summary>
    Public Sub PrefSetStringValue(ByVal PrefPath As String, ByVal value As String, ByVal userID As Guid, ByVal PrefType As PrefOptionAttribute.PrefType)
        Try
            If (PrefType = PrefOptionAttribute.PrefType.NoSyncPref) Then
                Exit Sub
            End If

            If String.IsNullOrEmpty(value) Then
                value = String.Empty
            End If

            ' An empty string gives the bounds 0 To -1, which is a zero-length array, so the copy
            ' and the write still run and store an empty value.
            Dim charArray(0 To value.Length - 1) As Char
            value.CopyTo(0, charArray, 0, value.Length)
            PrefSetObjectValue(PrefPath, charArray, userID, PrefType)
        Catch ex As Exception
            MSGlobal.ErrorMsgBox(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Lowest-level write: picks the Act! call by preference type after NoSyncPref and Nothing
    ''' values are rejected; a preference type that matches no case below writes nothing.
    ''' </summary>
    Public Sub PrefSetObjectValue(ByVal PrefPath As String, ByVal value As Object, ByVal userID As Guid, ByVal PrefType As PrefOptionAttribute.PrefType)
        Try
            If (PrefType = PrefOptionAttribute.PrefType.NoSyncPref) Then
                Exit Sub
            End If


            If value Is Nothing Then
                Exit Sub
            End If

            Select Case PrefType
                Case PrefOptionAttribute.PrefType.GlobalPref
                    ' Existence is checked for the current user and not for userID; an existing
                    ' preference is updated with the admin call, otherwise the value is set for
                    ' userID.
                    If PrefExist(PrefPath) Then
                        oActFramework.Preferences.UserPreferences.AdminUpdateDBPreference(PrefPath, value)
                    Else
                        oActFramework.Preferences.UserPreferences.SetObjectValue(PrefPath, value, userID)
                    End If
                Case PrefOptionAttribute.PrefType.PrivatePref
                    ' Existence is checked for userID here. The empty Char() placeholder
                    ' is written for userID before the real value.
                    If Not PrefExistForUser(PrefPath, userID) Then
                        'add empty Value to Preferencestructure
                        'otherwise (on some systems) ACT would ask you to Replace systemwide Preference Values
                        Dim oNullArray As Object = New Char(-1) {}
                        oActFramework.Preferences.UserPreferences.SetObjectValue(PrefPath, oNullArray, userID)
                        PrefSetObjectValueIntern(PrefPath, value, userID)
                    Else
                        PrefSetObjectValueIntern(PrefPath, value, userID)
                    End If
                Case PrefOptionAttribute.PrefType.StandardPref
                    ' Standard preferences skip any placeholder and go straight to the
                    ' change-checking write.
                    PrefSetObjectValueIntern(PrefPath, value, userID) 'Standard
            End Select
        Catch ex As Exception
            MSGlobal.ErrorMsgBox(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Writes value for userID only if its string form differs from the stored one, so repeating a
    ''' save with unchanged settings leaves the store untouched.
    ''' </summary>
    Private Sub PrefSetObjectValueIntern(ByVal PrefPath As String, ByVal value As Object, ByVal userID As Guid)
        Try
            If value Is Nothing Then
                Exit Sub
            End If
            Dim strOldValue As String
            Dim strNewValue As String
            Dim oldpref As Act.Shared.Config.Value
            ' Read through UserPreferencesDB for the same user the write targets, so the
            ' comparison is against that user's stored value.
            oldpref = oActFramework.Preferences.UserPreferencesDB.GetUserPreference(PrefPath, userID)
            If oldpref IsNot Nothing Then
                strOldValue = CStr(CTypeDynamic(oldpref.GetObjectValue, GetType(String)))
            Else
                strOldValue = Nothing
            End If
            ' Both sides are compared as strings: stored Char(){"a","b"} and new Char(){"a","b"}
            ' both give "ab" and nothing is written, and a stored Integer 5 matches a new String
            ' "5" in the same way.
            strNewValue = CStr(CTypeDynamic(value, GetType(String)))

            'sicherstellen, daß die Preference gleich bleibt (Vergleich der Strings)

            If String.Compare(strNewValue, strOldValue) <> 0 Then
                oActFramework.Preferences.UserPreferences.SetObjectValue(PrefPath, value, userID)
            End If
        Catch ex As Exception
            MSGlobal.ErrorMsgBox(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Returns the stored text for userID, reassembling chunked long strings; a missing preference
    ''' gives String.Empty, while a failure inside gives Nothing and records the message on the
    ''' error manager.
    ''' </summary>
    Public Function PrefGetString(ByVal PrefPath As String, ByVal userID As Guid) As String
        Try
            Dim retval As String
            Try
                Dim oPrefStorage As Act.Shared.Config.Value = oActFramework.Preferences.UserPreferencesDB.GetUserPreference(PrefPath, userID)
                If oPrefStorage Is Nothing Then
                    Return String.Empty
                End If
                ' A Char() value, as written by PrefSetStringValue, converts to its text here;
                ' other stored types convert through their string form.
                retval = CStr(CTypeDynamic(oPrefStorage.GetObjectValue, GetType(String)))
                If retval Is Nothing Then
                    Return String.Empty
                End If
                ' Only a value with both markers counts as a long string, so ordinary text that
                ' merely starts with the start marker is returned as it is.
                If retval.StartsWith(LONGSTRING_START) And retval.EndsWith(LONGSTRING_END) Then
                    Return PrefGetLongString(PrefPath, retval, userID)
                Else
                    Return retval
                End If
            Catch ex As Exception
                ErrorManager.SetError(ex.Message)
                Return Nothing
            End Try

        Catch ex As Exception
            MSGlobal.ErrorMsgBox(ex)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Rebuilds a long string by reading each chunk listed in longStringInfo under PrefPath and
    ''' appending them in the listed order.
    ''' </summary>
    Private Function PrefGetLongString(ByVal PrefPath As String, _
                                       ByVal longStringInfo As String, _
                                       ByVal userID As Guid) As String
        Try
            If Not (longStringInfo.StartsWith(LONGSTRING_START) And longStringInfo.EndsWith(LONGSTRING_END)) Then
                ErrorManager.SetError("PrefGetLongString wurde mit einer falschen longStringInfo aufgerufen.")
                Return String.Empty
            End If

            Dim longString As String = String.Empty
            ' Cuts off both markers, so "!<longstring>0,1,2</longstring>" leaves "0,1,2", which
            ' the split turns into {"0","1","2"}.
            Dim strInfo As String = longStringInfo.Substring(LONGSTRING_START.Length, longStringInfo.Length - LONGSTRING_START.Length - LONGSTRING_END.Length)
            Dim infoParts() As String = strInfo.Split(","c)
            Dim i As Integer
            Dim path As String

            For i = 0 To infoParts.Length - 1 'Reihenfolge der Strings ist wichtig
                path = PrefPath & PATH_SEPARATOR & infoParts(i)
                If PrefExistForUser(path, userID) Then
                    ' Each chunk is read through PrefGetString; a chunk is a plain Char() value
                    ' with no markers, so this does not recurse further.
                    longString &= PrefGetString(path, userID)
                Else
                    ' A missing chunk is left out and recorded, so the result is shorter than the
                    ' original text instead of the method failing.
                    ErrorManager.SetError("Pref """ & path & """ existiert nicht!")
                End If
            Next
            Return longString

        Catch ex As Exception
            MSGlobal.ErrorMsgBox(ex)
            Return String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Returns the elements listed in the STRINGARRAY marker at PrefPath in index order; a missing
    ''' preference or a value without the marker gives Nothing.
    ''' </summary>
    Public Function PrefGetStringArray(ByVal PrefPath As String, ByVal userID As Guid) As String()
        Try
            Dim retval As String
            Dim oPrefStorage As Act.Shared.Config.Value
            Dim stringArray() As String
            Dim arrayInfo() As String
            Dim path As String
            Dim i As Integer
            Dim stringArrayInfo As String

            Try
                oPrefStorage = oActFramework.Preferences.UserPreferencesDB.GetUserPreference(PrefPath, userID)
                If oPrefStorage Is Nothing Then
                    Return Nothing
                End If

                ' A stored Char() converts to the marker text here; the marker check below tells
                ' an array apart from an ordinary string stored at the same path.
                retval = CStr(CTypeDynamic(oPrefStorage.GetObjectValue, GetType(String)))
                If retval Is Nothing Then
                    ErrorManager.SetError("Kein Array bei PrefPath=""" & PrefPath & """ gefunden!")
                    Return Nothing
                End If
                If Not (retval.StartsWith(STRINGARRAY_START) And retval.EndsWith(STRINGARRAY_END)) Then
                    ErrorManager.SetError("Kein Array bei PrefPath=""" & PrefPath & """ gefunden!")
                    Return Nothing
                End If

                stringArrayInfo = retval.Substring(STRINGARRAY_START.Length, retval.Length - STRINGARRAY_START.Length - STRINGARRAY_END.Length)
                ' Empty entries are dropped, so an empty marker "!<stringarray></stringarray>"
                ' yields a zero-length array, matching what PrefSetStringArray writes for an empty
                ' or Nothing input.
                arrayInfo = stringArrayInfo.Split(New Char() {","c}, StringSplitOptions.RemoveEmptyEntries)
                ReDim stringArray(arrayInfo.Length - 1)

                For i = 0 To arrayInfo.Length - 1
                    path = PrefPath & PATH_SEPARATOR & arrayInfo(i)
                    If PrefExistForUser(path, userID) Then
                        ' Each element goes through PrefGetString, so an element stored in chunks
                        ' is reassembled here as well.
                        stringArray(i) = PrefGetString(path, userID)
                    Else
                        ' A missing element keeps its slot as an empty string, so the array length
                        ' and positions still match the marker.
                        stringArray(i) = String.Empty
                        ErrorManager.SetError("Pref """ & path & """ existiert nicht!")
                    End If
                Next
                Return stringArray

            Catch ex As Exception
                ErrorManager.SetError(ex.Message)
                Return Nothing
            End Try
        Catch ex As Exception
            MSGlobal.ErrorMsgBox(ex)
            Return Nothing
        End Try

    End Function

    ''' <summary>
    ''' Object-array counterpart of PrefGetStringArray: reads the ARRAY marker at PrefPath and
    ''' returns the elements it lists, each read back with PrefGetObject.
    ''' </summary>
    Public Function PrefGetObjectArray(ByVal PrefPath As String, ByVal userID As Guid) As Object()
        Try
            Dim retval As String
            Dim oPrefStorage As Act.Shared.Config.Value
            Dim objectArray() As Object
            Dim arrayInfo() As String
            Dim path As String
            Dim i As Integer
            Dim stringArrayInfo As String

            Try
                oPrefStorage = oActFramework.Preferences.UserPreferencesDB.GetUserPreference(PrefPath, userID)
                If oPrefStorage Is Nothing Then Return Nothing

                retval = CStr(CTypeDynamic(oPrefStorage.GetObjectValue, GetType(String)))
                If retval Is Nothing Then
                    ErrorManager.SetError("Kein Array bei PrefPath=""" & PrefPath & """ gefunden!")
                    Return Nothing
                End If
                If Not (retval.StartsWith(ARRAY_START) And retval.EndsWith(ARRAY_END)) Then
                    ErrorManager.SetError("Kein Array bei PrefPath=""" & PrefPath & """ gefunden!")
                    Return Nothing
                End If

                ' Removes the "!<array>" and "</array>" markers, so "!<array>0,1</array>" leaves
                ' "0,1" for the split.
                stringArrayInfo = retval.Substring(ARRAY_START.Length, retval.Length - ARRAY_START.Length - ARRAY_END.Length)
                arrayInfo = stringArrayInfo.Split(New Char() {","c}, StringSplitOptions.RemoveEmptyEntries)
                ReDim objectArray(arrayInfo.Length - 1)

                For i = 0 To arrayInfo.Length - 1
                    path = PrefPath & PATH_SEPARATOR & arrayInfo(i)
                    If PrefExistForUser(path, userID) Then
                        ' PrefGetObject restores each element by its stored form, so an element
                        ' may come back as a String, a String(), a nested Object() or a scalar
                        ' such as Integer.
                        objectArray(i) = PrefGetObject(path, userID)
                    Else
                        ' A missing element keeps its slot as Nothing, so positions still line up
                        ' with the marker's indexes.
                        objectArray(i) = Nothing
                        ErrorManager.SetError("Pref """ & path & """ existiert nicht!")
                    End If
                Next
                Return objectArray

            Catch ex As Exception
                ErrorManager.SetError(ex.Message)
                Return Nothing
            End Try
        Catch ex As Exception
            MSGlobal.ErrorMsgBox(ex)
            Return Nothing
        End Try

    End Function

    ''' <summary>
    ''' Returns the stored value only when it is an Integer; a missing preference or a value of
    ''' another type, including a numeric string, gives 0, and a caught exception also gives 0
    ''' because the function then ends without Return.
    ''' </summary>
    Public Function PrefGetInteger(ByVal PrefPath As String, ByVal userID As Guid) As Integer
        Try
            Dim ReturnValue As Integer
            Dim PreFContainer As Act.Shared.Config.Value = oActFramework.Preferences.UserPreferencesDB.GetUserPreference(PrefPath, userID)

            If PreFContainer IsNot Nothing AndAlso TypeOf PreFContainer.GetObjectValue Is Integer Then
                ReturnValue = CInt(PreFContainer.GetObjectValue)
            End If
            Return ReturnValue

        Catch ex As Exception
            MSGlobal.ErrorMsgBox(ex)
        End Try
    End Function

    ''' <summary>
    ''' Returns the stored value only when it is a Boolean; a missing preference, a value of another
    ''' type or a caught exception all give False.
    ''' </summary>
    Public Function PrefGetBool(ByVal PrefPath As String, ByVal userID As Guid) As Boolean
        Try
            Dim ReturnValue As Boolean
            Dim PreFContainer As Act.Shared.Config.Value = oActFramework.Preferences.UserPreferencesDB.GetUserPreference(PrefPath, userID)

            If PreFContainer IsNot Nothing AndAlso TypeOf PreFContainer.GetObjectValue Is Boolean Then
                ReturnValue = CBool(PreFContainer.GetObjectValue)
            End If
            Return ReturnValue

        Catch ex As Exception
            MSGlobal.ErrorMsgBox(ex)
        End Try
    End Function


    ''' <summary>
    ''' General reader used by loadComplexObject and PrefGetObjectArray; it decodes strings and the
    ''' marker formats and returns scalars as they were stored.
    ''' </summary>
    Public Function PrefGetObject(ByVal PrefPath As String, ByVal userID As Guid) As Object
        Try
            If PrefPath.ToLower.IndexOf("/actregion") > 0 Then

            End If
            Dim oContainer As Act.Shared.Config.Value = oActFramework.Preferences.UserPreferencesDB.GetUserPreference(PrefPath, userID)
            If oContainer Is Nothing Then Return Nothing

            ' Only Char() values are strings in this layout; Integer, Boolean and other scalars
            ' fall to the Else branch and are returned unchanged.
            If TypeOf oContainer.GetObjectValue Is Char() Then
                Dim retval As String = CStr(CTypeDynamic(oContainer.GetObjectValue, GetType(String)))
                If retval Is Nothing Then
                    Return oContainer.GetObjectValue
                End If
                If retval.StartsWith(LONGSTRING_START) And retval.EndsWith(LONGSTRING_END) Then
                    ' Each marker format is recognised by both its start and end marker, then
                    ' rebuilt by the matching reader from the children under this same PrefPath.
                    Return PrefGetLongString(PrefPath, retval, userID)
                ElseIf retval.StartsWith(STRINGARRAY_START) And retval.EndsWith(STRINGARRAY_END) Then
                    Return PrefGetStringArray(PrefPath, userID)
                ElseIf retval.StartsWith(ARRAY_START) And retval.EndsWith(ARRAY_END) Then
                    Return PrefGetObjectArray(PrefPath, userID)
                Else
                    Return retval
                End If
            Else
                Return oContainer.GetObjectValue
            End If
        Catch ex As Exception
            MSGlobal.ErrorMsgBox(ex)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Checks existence for the framework's current user only; callers that need another user's
    ''' preference use PrefExistForUser.
    ''' </summary>
    Public Function PrefExist(ByVal PrefPath As String) As Boolean
        Try
            Try
                Return PrefExistForUser(PrefPath, oActFramework.CurrentUser.ID)
            Catch ex As Exception
                ErrorManager.SetError(ex.Message)
                Return False
            End Try
        Catch ex As Exception
            MSGlobal.ErrorMsgBox(ex)
        End Try
    End Function

    ''' <summary>
    ''' A preference counts as existing when UserPreferencesDB returns a value object for that path
    ''' and user; an exception counts as not existing and is recorded.
    ''' </summary>
    Private Function PrefExistForUser(ByVal PrefPath As String, ByVal userID As Guid) As Boolean
        Try
            Return (oActFramework.Preferences.UserPreferencesDB.GetUserPreference(PrefPath, userID) IsNot Nothing)
        Catch ex As Exception
            ErrorManager.SetError(ex.Message)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Deletes the preference at PrefPath and, with RemoveCompleteHive, every value beneath it, so
    ''' chunks and array elements go along with their parent; nothing happens if the path does not
    ''' exist for the current user.
    ''' </summary>
    Public Sub PrefRemove(ByVal PrefPath As String, ByVal RemoveCompleteHive As Boolean)
        Try
            If PrefExist(PrefPath) Then
                If RemoveCompleteHive Then
                    ' The hive is read for the current user, so the children removed are those
                    ' visible to that user.
                    Dim oHive As Act.Shared.Config.Key = oActFramework.Preferences.UserPreferencesDB.GetUserPreferenceHive(PrefPath, oActFramework.CurrentUser.ID)
                    Dim keys() As String = oHive.GetValueKeys
                    Dim i As Integer

                    For i = 0 To keys.Length - 1
                        ' Each child is removed with RemoveCompleteHive True, so deeper levels are
                        ' removed too; for example removing "A" removes "A/0", then chunks such as
                        ' "A/0/0" under it, and finally "A".
                        PrefRemove(oHive.Name & PATH_SEPARATOR & keys(i), True)
                    Next
                End If

                ' The parent itself is removed after its children.
                oActFramework.Preferences.UserPreferences.RemoveDBPreference(PrefPath)
            End If

        Catch ex As Exception
            MSGlobal.ErrorMsgBox(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Saves every readable property that carries PrefOptionAttribute at PrefPath/PropertyName,
    ''' after writing a "TypeName Version" header at PrefPath; types without PrefClassAttribute are
    ''' skipped entirely.
    ''' </summary>
    Public Sub saveComplexObject(ByVal PrefPath As String, ByVal obj As Object, ByVal userID As Guid, ByVal oSaveMode As SaveMode, ByVal oSyncPriority As PrefOptionAttribute.SyncType)
        Try
            If obj Is Nothing Then Exit Sub
            Dim attr() As Object
            Dim oType As Type = obj.GetType

            attr = oType.GetCustomAttributes(GetType(PrefClassAttribute), False)
            If attr Is Nothing OrElse attr.Length < 1 Then Exit Sub

            Dim PrefClass As PrefClassAttribute = TryCast(attr(0), PrefClassAttribute)
            If PrefClass Is Nothing Then Exit Sub


            ' The header is always written as StandardPref whatever the save mode; checkPref
            ' compares it with the type name and PrefClassVersion before loadComplexObject will
            ' read any property.
            PrefSetString(PrefPath, oType.Name & " " & PrefClass.PrefClassVersion, userID, PrefOptionAttribute.PrefType.StandardPref)

            Dim oPropertyInfos() As Reflection.PropertyInfo
            oPropertyInfos = oType.GetProperties()
            Dim i As Integer
            Dim pref As PrefOptionAttribute
            Dim value As Object

            For i = 0 To oPropertyInfos.Length - 1
                attr = oPropertyInfos(i).GetCustomAttributes(GetType(PrefOptionAttribute), False)
                If attr IsNot Nothing AndAlso attr.Length >= 1 Then
                    pref = TryCast(attr(0), PrefOptionAttribute)
                    If pref IsNot Nothing Then
                        If oPropertyInfos(i).CanRead Then
                            ' The property value is read before the sync check, so a getter runs
                            ' even for properties this call does not save.
                            value = oPropertyInfos(i).GetValue(obj, Nothing)
                            ' Sync types are compared as bit flags: an attribute with SyncPriority
                            ' 2 and a requested oSyncPriority of 3 share bit 2 and are saved,
                            ' while a requested value of 1 skips that property.
                            If (pref.SyncPriority And oSyncPriority) <> 0 Then
                                Select Case oSaveMode
                                    Case SaveMode.SaveStandard
                                        Select Case pref.StandardMode
                                            Case PrefOptionAttribute.PrefType.StandardPref
                                                PrefSetObject(PrefPath & PATH_SEPARATOR & oPropertyInfos(i).Name, value, userID, PrefOptionAttribute.PrefType.StandardPref)
                                            Case PrefOptionAttribute.PrefType.GlobalPref
                                                PrefSetObject(PrefPath & PATH_SEPARATOR & oPropertyInfos(i).Name, value, userID, PrefOptionAttribute.PrefType.GlobalPref)
                                            Case PrefOptionAttribute.PrefType.PrivatePref
                                                PrefSetObject(PrefPath & PATH_SEPARATOR & oPropertyInfos(i).Name, value, userID, PrefOptionAttribute.PrefType.PrivatePref)
                                            ' A property marked NoSyncPref in the chosen mode is
                                            ' not written, and any value stored for it earlier
                                            ' stays in place.
                                            Case PrefOptionAttribute.PrefType.NoSyncPref
                                                'kein Speichern bei NoSyncPref
                                        End Select
                                    Case SaveMode.SaveGlobal
                                        Select Case pref.GlobalMode
                                            Case PrefOptionAttribute.PrefType.StandardPref
                                                PrefSetObject(PrefPath & PATH_SEPARATOR & oPropertyInfos(i).Name, value, userID, PrefOptionAttribute.PrefType.StandardPref)
                                            Case PrefOptionAttribute.PrefType.GlobalPref
                                                PrefSetObject(PrefPath & PATH_SEPARATOR & oPropertyInfos(i).Name, value, userID, PrefOptionAttribute.PrefType.GlobalPref)
                                            Case PrefOptionAttribute.PrefType.PrivatePref
                                                PrefSetObject(PrefPath & PATH_SEPARATOR & oPropertyInfos(i).Name, value, userID, PrefOptionAttribute.PrefType.PrivatePref)
                                            Case PrefOptionAttribute.PrefType.NoSyncPref
                                                'kein Speichern bei NoSyncPref
                                        End Select
                                    Case SaveMode.SaveAllGlobal
                                        ' SaveAllGlobal ignores the attribute's modes and writes
                                        ' every selected property as a global preference, which
                                        ' first removes its existing hive in PrefSetObject.
                                        PrefSetObject(PrefPath & PATH_SEPARATOR & oPropertyInfos(i).Name, value, userID, PrefOptionAttribute.PrefType.GlobalPref)
                                End Select
                            End If
                        Else
                            MsgBox(String.Format(ResPreferences.PropertyNotReadable, oPropertyInfos(i).Name))
                        End If
                    End If
                End If
            Next
        Catch ex As Exception
            MSGlobal.ErrorMsgBox(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Fills the tagged properties of oTarget either with their attribute defaults or with stored
    ''' values; a Nothing target, or a header that does not match, leaves the object unchanged.
    ''' </summary>
    Public Sub loadComplexObject(ByVal PrefPath As String, ByRef oTarget As Object, ByVal userID As Guid, ByVal oLoadMode As LoadMode, ByVal oSyncPriority As PrefOptionAttribute.SyncType)
        Try
            If Not oTarget Is Nothing Then
                ' LoadDefaults never reads the store and does not check the header, so it works
                ' even when nothing has been saved for PrefPath yet.
                If oLoadMode = LoadMode.LoadDefaults Then
                    Dim attr() As Reflection.PropertyInfo = oTarget.GetType.GetProperties()
                    Dim i As Integer
                    Dim attrib() As Object
                    Dim pref As PrefOptionAttribute
                    Dim value As Object

                    For i = 0 To attr.Length - 1
                        attrib = attr(i).GetCustomAttributes(GetType(PrefOptionAttribute), False)
                        If attrib IsNot Nothing AndAlso attrib.Length >= 1 Then
                            pref = TryCast(attrib(0), PrefOptionAttribute)
                            If pref IsNot Nothing AndAlso (pref.SyncPriority And oSyncPriority) <> 0 Then
                                ' The default is assigned as it is, and a type mismatch with the
                                ' property surfaces as an exception from SetValue, which is shown
                                ' and does not stop the other properties.
                                value = pref.DefaultValue
                                If attr(i).CanWrite Then
                                    Try
                                        attr(i).SetValue(oTarget, value, Nothing)
                                    Catch ex As Exception
                                        MsgBox(ex.Message)
                                    End Try
                                Else
                                    MsgBox(String.Format(ResPreferences.PropertyNotWritable, attr(i).Name))
                                End If
                            End If
                        End If
                    Next
                Else
                    ' Stored values are read only when the header at PrefPath names this type and
                    ' its current PrefClassVersion, so changing the version makes older saved
                    ' settings unreadable.
                    If checkPref(PrefPath, userID, oTarget.GetType) Then
                        Dim attr() As System.Reflection.PropertyInfo = oTarget.GetType.GetProperties()
                        Dim i As Integer
                        Dim attrib() As Object
                        Dim pref As PrefOptionAttribute
                        Dim value As Object

                        For i = 0 To attr.Length - 1
                            attrib = attr(i).GetCustomAttributes(GetType(PrefOptionAttribute), False)
                            If attrib IsNot Nothing AndAlso attrib.Length >= 1 Then
                                pref = TryCast(attrib(0), PrefOptionAttribute)
                                If pref IsNot Nothing AndAlso (pref.SyncPriority And oSyncPriority) <> 0 Then
                                    ' Read through PrefGetObject, so strings, long strings, arrays
                                    ' and scalars come back in the form they were written by
                                    ' saveComplexObject.
                                    value = PrefGetObject(PrefPath & PATH_SEPARATOR & attr(i).Name, userID)
                                    ' A property with no stored value falls back to its attribute
                                    ' default, so properties added after the last save still get a
                                    ' value.
                                    If value Is Nothing Then
                                        value = pref.DefaultValue
                                    ElseIf TypeOf value Is String AndAlso value Is String.Empty Then
                                        value = pref.DefaultValue
                                    End If
                                    If attr(i).CanWrite Then
                                        Try
                                            attr(i).SetValue(oTarget, value, Nothing)
                                        Catch ex As Exception
                                            MsgBox(ex.Message)
                                        End Try
                                    Else
                                        MsgBox(String.Format(ResPreferences.PropertyNotWritable, attr(i).Name))
                                    End If
                                End If
                            End If
                        Next
                    End If
                End If
            End If
        Catch ex As Exception
            MSGlobal.ErrorMsgBox(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Returns True only when PrefPath holds a header "Name Version" whose Name equals oType.Name
    ''' and whose Version equals the type's PrefClassVersion; any other case, including exceptions,
    ''' ends in the final Return False.
    ''' </summary>
    Private Function checkPref(ByVal PrefPath As String, ByVal userID As Guid, ByVal oType As Type) As Boolean
        Try
            If PrefExistForUser(PrefPath, userID) Then
                Dim attr() As Object
                Dim PrefClass As PrefClassAttribute
                Dim PrefClassName As String
                Dim PrefClassVersion As String

                Dim srcType As String = PrefGetString(PrefPath, userID)
                ' The header is split at its first space: "MyOptions 1.2" gives name "MyOptions"
                ' and version "1.2"; a header without a space, or one starting with a space, is
                ' rejected.
                If srcType IsNot Nothing AndAlso srcType.IndexOf(" "c) > 0 Then
                    PrefClassName = srcType.Substring(0, srcType.IndexOf(" "c))
                    PrefClassVersion = srcType.Substring(srcType.IndexOf(" "c) + 1, srcType.Length - srcType.IndexOf(" "c) - 1)

                    If PrefClassName = oType.Name Then
                        attr = oType.GetCustomAttributes(GetType(PrefClassAttribute), False)
                        If attr IsNot Nothing AndAlso attr.Length >= 1 Then
                            PrefClass = TryCast(attr(0), PrefClassAttribute)
                            If PrefClass IsNot Nothing Then
                                If PrefClassVersion = PrefClass.PrefClassVersion Then
                                    Return True
                                End If
                            End If
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            MSGlobal.ErrorMsgBox(ex)
        End Try
        Return False
    End Function

#End Region

End Class
