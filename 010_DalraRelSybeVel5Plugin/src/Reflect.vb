' Walks dot-separated member paths on an object by reflection, reading each segment as a field or
' property of the object reached so far, including non-public and shared members. GetObject
' returns the final value. GetField, GetProperty and InvokeMethod walk all but the last segment
' the same way, then resolve the last segment as a field, a property or a method on the object
' reached. Every step fails soft: a missing member or a Nothing intermediate value ends the walk
' with Nothing, and with showErrorMsg set a German message box names the path prefix that failed.
' GetProperty also accepts an index in parentheses on intermediate segments and uses
' IsGenericCollection to decide how to apply it.
Imports System.Reflection

''' <summary>
''' All members are Shared and keep no state, so calls do not depend on each other or on call order.
''' </summary>
Public Class Reflect
    ''' <summary>
    ''' Giebt die Property eines Objects zurück
    ''' z.B. für obj = DBTab(); und objectPath = "dataSet" 
    ''' wird obj.DataSet zurück gegeben
    ''' </summary>
    ''' <param name="obj">Das Haupt-Objekt</param>
    ''' <param name="objectPath">Der Pfad zur Property in Form "PROPERTY1.PROPERTY2..."</param>
    ''' <param name="ShowErrorMsg">Bestimmt ob eine Fehlermeldung im Fehlerfall angezeigt werden soll (Voreinstellung = False)</param>
    ''' <returns>der Wert im passenden Type oder Nothing wenn die Eigenschaft nicht gefunden wurde</returns>
    Public Shared Function GetObject(ByVal obj As Object, ByVal ObjectPath As String, Optional ByVal showErrorMsg As Boolean = False) As Object
        ' Split runs before the Nothing check on obj, so a Nothing ObjectPath raises
        ' NullReferenceException instead of returning Nothing; an empty path gives one empty
        ' segment, which matches no member and returns Nothing.
        Dim paths() As String = ObjectPath.Split("."c)
        Dim result As Object = obj
        If result Is Nothing Then
            If showErrorMsg Then MsgBox("obj ist Nothing.")
            Return Nothing
        End If
        ' Each pass replaces result with the value of the current segment, so "A.B" reads obj.A
        ' and then (obj.A).B; the type is taken fresh from the runtime object each time, not from
        ' the declared member type.
        For index As Integer = 0 To paths.Length - 1
            Dim oType As Type = result.GetType
            ' With Instance, Static, Public and NonPublic, private and shared members of the
            ' runtime type are found, but private members declared only on a base class are not
            ' returned by GetMember.
            Dim oTypes() As System.Reflection.MemberInfo = oType.GetMember(paths(index), System.Reflection.BindingFlags.Instance Or System.Reflection.BindingFlags.Static Or System.Reflection.BindingFlags.Public Or System.Reflection.BindingFlags.NonPublic)

            If oTypes Is Nothing OrElse oTypes.Length < 1 Then
                If showErrorMsg Then
                    ' The message shows only the prefix before the failing segment, e.g. for
                    ' "A.B.C" failing at C it reports "OBJECT.A.B" hat keine Member.
                    Dim sMsg As String = "Der ObjectPath=" & """" & ObjectPath & """" & " wurde nicht gefunden."
                    sMsg &= vbCrLf & vbCrLf & """OBJECT"
                    For tmpIndex As Integer = 0 To index - 1
                        sMsg &= "." & paths(tmpIndex)
                    Next
                    sMsg &= """ hat keine Member."
                    MsgBox(sMsg)
                End If
                Return Nothing
            End If

            ' Only the kind of the first match picks the branch; the name is then looked up again
            ' as a field or property to get the typed info needed for reading.
            Dim oType0 As MemberInfo = oTypes(0)
            Select Case oType0.MemberType
                Case MemberTypes.Field
                    Dim info As FieldInfo = oType.GetField(paths(index), System.Reflection.BindingFlags.Instance Or System.Reflection.BindingFlags.Static Or System.Reflection.BindingFlags.Public Or System.Reflection.BindingFlags.NonPublic)
                    If info Is Nothing Then
                        If showErrorMsg Then
                            Dim sMsg As String = "Der ObjectPath=" & """" & ObjectPath & """" & " wurde nicht gefunden."
                            sMsg &= vbCrLf & vbCrLf & "Das Field """ & "OBJECT"
                            For tmpIndex As Integer = 0 To index
                                sMsg &= "." & paths(tmpIndex)
                            Next
                            sMsg &= """ wurde nicht gefunden."
                            MsgBox(sMsg)
                        End If
                        Return Nothing
                    End If
                    ' FieldInfo.GetValue ignores the instance for shared fields, so shared and
                    ' instance fields are both read through result.
                    result = info.GetValue(result)
                Case MemberTypes.Property
                    ' Looking up by name alone throws AmbiguousMatchException if the type has
                    ' several properties of this name, and it is not caught here.
                    Dim info As PropertyInfo = oType.GetProperty(paths(index), System.Reflection.BindingFlags.Instance Or System.Reflection.BindingFlags.Static Or System.Reflection.BindingFlags.Public Or System.Reflection.BindingFlags.NonPublic)
                    If info Is Nothing Then
                        If showErrorMsg Then
                            Dim sMsg As String = "Der ObjectPath=" & """" & ObjectPath & """" & " wurde nicht gefunden."
                            sMsg &= vbCrLf & vbCrLf & "Die Property """ & "OBJECT"
                            For tmpIndex As Integer = 0 To index
                                sMsg &= "." & paths(tmpIndex)
                            Next
                            sMsg &= """ wurde nicht gefunden."
                            MsgBox(sMsg)
                        End If
                        Return Nothing
                    End If
                    ' No index arguments are passed, so only parameterless properties can be read;
                    ' an indexed property throws TargetParameterCountException.
                    result = info.GetValue(result, Nothing)
                ' Methods, events, nested types and constructors cannot be stepped through, so a
                ' path naming one returns Nothing.
                Case Else
                    If showErrorMsg Then MsgBox("Der ObjectPath=" & """" & ObjectPath & """" & " wurde nicht gefunden.")
                    Return Nothing
            End Select
            ' This check runs after every step, the last included, so a member that exists but
            ' holds Nothing is reported the same way as a missing one.
            If result Is Nothing Then
                If showErrorMsg Then
                    Dim sMsg As String = "Der ObjectPath=" & """" & ObjectPath & """" & " wurde nicht gefunden."
                    sMsg &= vbCrLf & vbCrLf & """OBJECT"
                    For tmpIndex As Integer = 0 To index
                        sMsg &= "." & paths(tmpIndex)
                    Next
                    sMsg &= """ ist Nothing."
                    MsgBox(sMsg)
                End If
                Return Nothing
            End If
        Next
        ' For "A.B" this is the value of obj.A.B, boxed if it is a value type.
        Return result
    End Function


    ''' <summary>
    ''' Giebt ein Field eines Objects zurück
    ''' z.B. für obj = DBTab(); und objectPath = "dataSet._DataTable" 
    ''' wird obj.dataSet(ohne Beachtung der Schutzstufe) zurück gegeben
    ''' </summary>
    ''' <param name="obj">Das Haupt-Objekt</param>
    ''' <param name="objectPath">Der Pfad zur Field in Form "PROPERTY1.PROPERTY2.(...)FIELD"</param>
    ''' <param name="showErrorMsg">Bestimmt ob eine Fehlermeldung im Fehlerfall angezeigt werden soll (Voreinstellung = False)</param>
    ''' <returns>der Wert im passenden Type oder Nothing wenn die Eigenschaft nicht gefunden wurde</returns>
    Public Shared Function GetField(ByVal obj As Object, ByVal ObjectPath As String, Optional ByVal showErrorMsg As Boolean = False) As System.Reflection.FieldInfo
        Dim paths() As String = ObjectPath.Split("."c)
        Dim result As Object = obj
        If result Is Nothing Then
            If showErrorMsg Then MsgBox("obj ist Nothing.")
            Return Nothing
        End If
        Dim index As Integer
        ' The loop stops one segment early so the last one is never read as a value; for a
        ' single-segment path the body does not run and the field is looked up on obj itself, e.g.
        ' "dataSet._DataTable" reads obj.dataSet and then looks up _DataTable on that value.
        For index = 0 To paths.Length - 2
            Dim oType As Type = result.GetType
            Dim oTypes() As System.Reflection.MemberInfo = oType.GetMember(paths(index), System.Reflection.BindingFlags.Instance Or System.Reflection.BindingFlags.Static Or System.Reflection.BindingFlags.Public Or System.Reflection.BindingFlags.NonPublic)

            If oTypes Is Nothing OrElse oTypes.Length < 1 Then
                If showErrorMsg Then
                    Dim sMsg As String = "Der ObjectPath=" & """" & ObjectPath & """" & " wurde nicht gefunden."
                    sMsg &= vbCrLf & vbCrLf & """OBJECT"
                    For tmpIndex As Integer = 0 To index - 1
                        sMsg &= "." & paths(tmpIndex)
                    Next
                    sMsg &= """ hat keine Member."
                    MsgBox(sMsg)
                End If
                Return Nothing
            End If

            Dim oType0 As MemberInfo = oTypes(0)
            Select Case oType0.MemberType
                Case MemberTypes.Field
                    Dim info As FieldInfo = oType.GetField(paths(index), System.Reflection.BindingFlags.Instance Or System.Reflection.BindingFlags.Static Or System.Reflection.BindingFlags.Public Or System.Reflection.BindingFlags.NonPublic)
                    If info Is Nothing Then
                        If showErrorMsg Then
                            Dim sMsg As String = "Der ObjectPath=" & """" & ObjectPath & """" & " wurde nicht gefunden."
                            sMsg &= vbCrLf & vbCrLf & "Das Field """ & "OBJECT"
                            For tmpIndex As Integer = 0 To index
                                sMsg &= "." & paths(tmpIndex)
                            Next
                            sMsg &= """ wurde nicht gefunden."
                            MsgBox(sMsg)
                        End If
                        Return Nothing
                    End If
                    result = info.GetValue(result)
                Case MemberTypes.Property
                    Dim info As PropertyInfo = oType.GetProperty(paths(index), System.Reflection.BindingFlags.Instance Or System.Reflection.BindingFlags.Static Or System.Reflection.BindingFlags.Public Or System.Reflection.BindingFlags.NonPublic)
                    If info Is Nothing Then
                        If showErrorMsg Then
                            Dim sMsg As String = "Der ObjectPath=" & """" & ObjectPath & """" & " wurde nicht gefunden."
                            sMsg &= vbCrLf & vbCrLf & "Die Property """ & "OBJECT"
                            For tmpIndex As Integer = 0 To index
                                sMsg &= "." & paths(tmpIndex)
                            Next
                            sMsg &= """ wurde nicht gefunden."
                            MsgBox(sMsg)
                        End If
                        Return Nothing
                    End If
                    result = info.GetValue(result, Nothing)
            End Select
            If result Is Nothing Then
                If showErrorMsg Then
                    Dim sMsg As String = "Der ObjectPath=" & """" & ObjectPath & """" & " wurde nicht gefunden."
                    sMsg &= vbCrLf & vbCrLf & """OBJECT"
                    For tmpIndex As Integer = 0 To index
                        sMsg &= "." & paths(tmpIndex)
                    Next
                    sMsg &= """ ist Nothing."
                    MsgBox(sMsg)
                End If
                Return Nothing
            End If
        Next
        index = paths.Length - 1
        ' Only fields are looked up on the reached object, so a path ending in a property name
        ' returns Nothing here.
        Dim resultType As Type = result.GetType
        Dim resultInfo As FieldInfo = resultType.GetField(paths(index), System.Reflection.BindingFlags.Instance Or System.Reflection.BindingFlags.Static Or System.Reflection.BindingFlags.Public Or System.Reflection.BindingFlags.NonPublic)
        If resultInfo Is Nothing Then
            If showErrorMsg Then
                Dim sMsg As String = "Der ObjectPath=" & """" & ObjectPath & """" & " wurde nicht gefunden."
                sMsg &= vbCrLf & vbCrLf & "Das Field """ & "OBJECT"
                For tmpIndex As Integer = 0 To index
                    sMsg &= "." & paths(tmpIndex)
                Next
                sMsg &= """ wurde nicht gefunden."
                MsgBox(sMsg)
            End If
            Return Nothing
        End If
        ' The result is field metadata, not the field's value; reading it needs the owning object,
        ' which this method does not return, so the caller must reach it separately, e.g. through
        ' GetObject with the prefix.
        Return resultInfo
    End Function

    ''' <summary>
    ''' Giebt eine Property eines Objects zurück
    ''' z.B. für obj = DBTab(); und objectPath = "rows(3)._Row.Index" 
    ''' wird obj.row(3)Objekt, in dem _Row(die Position der Row im Grid) zurück gegeben
    ''' </summary>
    ''' <param name="obj">Das Haupt-Objekt</param>
    ''' <param name="objectPath">Der Pfad zur Property in Form "PROPERTY1.PROPERTY2.(...)PROPERTY"</param>
    ''' <param name="ShowErrorMsg">Bestimmt ob eine Fehlermeldung im Fehlerfall angezeigt werden soll (Voreinstellung = False)</param>
    ''' <param name="PropertiesObject">Falls die rückgabe der Property noch benötigt wird, wird diese ebenfalls zurück gegebn</param>
    ''' <returns>der Wert im passenden Type oder Nothing wenn die Eigenschaft nicht gefunden wurde</returns>
    Public Shared Function GetProperty(ByVal obj As Object, ByVal ObjectPath As String, Optional ByVal showErrorMsg As Boolean = False, Optional ByRef PropertiesObject As Object = Nothing) As System.Reflection.PropertyInfo
        Dim paths() As String = ObjectPath.Split("."c)
        Dim result As Object = obj
        If result Is Nothing Then
            If showErrorMsg Then MsgBox("obj ist Nothing.")
            Return Nothing
        End If
        Dim index As Integer
        ' As in GetField, the last segment is excluded, and it is also never parsed for an index.
        For index = 0 To paths.Length - 2
            Dim oType As Type = result.GetType
            Dim path As String = paths(index)
            Dim indexValue As Object
            Dim index2Value As Integer
            ' A segment like "rows(3)" gives indexPosStart 4 and indexPosEnd 6, so the text
            ' between is "3" and the member name becomes "rows".
            Dim indexPosStart As Integer = path.IndexOf("("c)
            Dim indexPosEnd As Integer = path.IndexOf(")"c)
            ' The parenthesis must not be the first character and must enclose at least one
            ' character, so "rows()" or "(3)" stays unparsed, is looked up literally and matches
            ' no member.
            If (indexPosStart > 0) And (indexPosEnd > indexPosStart + 1) Then
                Dim strIndexValue As String = path.Substring(indexPosStart + 1, indexPosEnd - indexPosStart - 1)
                ' TryParse decides the index type: "rows(3)" yields the Integer 3, while
                ' "items(abc)" keeps the String "abc".
                If Not Integer.TryParse(strIndexValue, index2Value) Then
                    indexValue = strIndexValue
                Else
                    indexValue = index2Value
                End If
                ' Only the lookup name is stripped; the error messages below still print the
                ' original segment text with its parentheses.
                path = path.Substring(0, indexPosStart)
            Else
                indexValue = Nothing
            End If
            Dim oTypes() As System.Reflection.MemberInfo = oType.GetMember(path, System.Reflection.BindingFlags.Instance Or System.Reflection.BindingFlags.Static Or System.Reflection.BindingFlags.Public Or System.Reflection.BindingFlags.NonPublic)

            If oTypes Is Nothing OrElse oTypes.Length < 1 Then
                If showErrorMsg Then
                    Dim sMsg As String = "Der ObjectPath=" & """" & ObjectPath & """" & " wurde nicht gefunden."
                    sMsg &= vbCrLf & vbCrLf & """OBJECT"
                    For tmpIndex As Integer = 0 To index - 1
                        sMsg &= "." & paths(tmpIndex)
                    Next
                    sMsg &= """ hat keine Member."
                    MsgBox(sMsg)
                End If
                Return Nothing
            End If

            Dim oType0 As MemberInfo = oTypes(0)
            Select Case oType0.MemberType
                Case MemberTypes.Field
                    Dim info As FieldInfo = oType.GetField(path, System.Reflection.BindingFlags.Instance Or System.Reflection.BindingFlags.Static Or System.Reflection.BindingFlags.Public Or System.Reflection.BindingFlags.NonPublic)
                    If info Is Nothing Then
                        If showErrorMsg Then
                            Dim sMsg As String = "Der ObjectPath=" & """" & ObjectPath & """" & " wurde nicht gefunden."
                            sMsg &= vbCrLf & vbCrLf & "Das Field """ & "OBJECT"
                            For tmpIndex As Integer = 0 To index
                                sMsg &= "." & paths(tmpIndex)
                            Next
                            sMsg &= """ wurde nicht gefunden."
                            MsgBox(sMsg)
                        End If
                        Return Nothing
                    End If
                    result = info.GetValue(result)
                Case MemberTypes.Property
                    Dim info As PropertyInfo = Nothing
                    ' If several properties share the name, the fallback picks the one whose
                    ' single parameter type equals the runtime type of the index, Integer or
                    ' String; without an index the exception is rethrown to the caller.
                    Try
                        info = oType.GetProperty(path, System.Reflection.BindingFlags.Instance Or System.Reflection.BindingFlags.Static Or System.Reflection.BindingFlags.Public Or System.Reflection.BindingFlags.NonPublic)
                    Catch ex As AmbiguousMatchException
                        If indexValue Is Nothing Then Throw
                        info = oType.GetProperty(path, System.Reflection.BindingFlags.Instance Or System.Reflection.BindingFlags.Static Or System.Reflection.BindingFlags.Public Or System.Reflection.BindingFlags.NonPublic, Nothing, Nothing, New Type() {indexValue.GetType()}, Nothing)
                    End Try
                    If info Is Nothing Then
                        If showErrorMsg Then
                            Dim sMsg As String = "Der ObjectPath=" & """" & ObjectPath & """" & " wurde nicht gefunden."
                            sMsg &= vbCrLf & vbCrLf & "Die Property """ & "OBJECT"
                            For tmpIndex As Integer = 0 To index
                                sMsg &= "." & paths(tmpIndex)
                            Next
                            sMsg &= """ wurde nicht gefunden."
                            MsgBox(sMsg)
                        End If
                        Return Nothing
                    End If
                    If indexValue Is Nothing Then
                        result = info.GetValue(result, Nothing)
                    Else
                        ' For a property whose type is a collection, the index selects an element
                        ' of the returned value instead of being passed as a property argument;
                        ' arrays and List(Of T) qualify through the non-generic ICollection.
                        If (GetType(System.Collections.ICollection).IsAssignableFrom(info.PropertyType) OrElse _
                            IsGenericCollection(info.PropertyType)) Then
                            Dim i As Integer = 0
                            Dim items As System.Collections.IEnumerable = DirectCast(info.GetValue(result, Nothing), System.Collections.IEnumerable)
                            ' Resetting result means a position past the end, or a String index,
                            ' leaves Nothing, which the check after the Select reports as Nothing.
                            result = Nothing
                            For Each value As Object In items
                                ' Elements are counted from zero in enumeration order, so
                                ' "rows(3)" takes the fourth element.
                                If TypeOf indexValue Is Integer AndAlso i = index2Value Then
                                    result = value
                                    Exit For
                                End If
                                i += 1
                            Next
                        Else
                            ' Otherwise the index is passed as the argument of a parameterized
                            ' property, e.g. a default Item(3) or a named property taking a String
                            ' key.
                            result = info.GetValue(result, New Object() {indexValue})
                        End If
                    End If
            End Select
            If result Is Nothing Then
                If showErrorMsg Then
                    Dim sMsg As String = "Der ObjectPath=" & """" & ObjectPath & """" & " wurde nicht gefunden."
                    sMsg &= vbCrLf & vbCrLf & """OBJECT"
                    For tmpIndex As Integer = 0 To index
                        sMsg &= "." & paths(tmpIndex)
                    Next
                    sMsg &= """ ist Nothing."
                    MsgBox(sMsg)
                End If
                Return Nothing
            End If
        Next
        index = paths.Length - 1
        Dim ResultType As Type = result.GetType
        ' PropertiesObject is only assigned when the caller passed a non-Nothing value in; with
        ' the default Nothing it stays Nothing, so a caller who needs the owner of the final
        ' property, e.g. for PropertyInfo.GetValue or SetValue, must pass a placeholder object.
        If PropertiesObject IsNot Nothing Then PropertiesObject = result
        ' The last segment is looked up by name only, with no index parsing, so an ambiguous name
        ' throws AmbiguousMatchException here.
        Dim resultInfo As PropertyInfo = ResultType.GetProperty(paths(index), System.Reflection.BindingFlags.Instance Or System.Reflection.BindingFlags.Static Or System.Reflection.BindingFlags.Public Or System.Reflection.BindingFlags.NonPublic)
        If resultInfo Is Nothing Then
            If showErrorMsg Then
                Dim sMsg As String = "Der ObjectPath=" & """" & ObjectPath & """" & " wurde nicht gefunden."
                sMsg &= vbCrLf & vbCrLf & "Das Field """ & "OBJECT"
                For tmpIndex As Integer = 0 To index
                    sMsg &= "." & paths(tmpIndex)
                Next
                sMsg &= """ wurde nicht gefunden."
                MsgBox(sMsg)
            End If
            Return Nothing
        End If
        Return resultInfo
    End Function

    ''' <summary>
    ''' Walks the prefix like GetObject, without index syntax, then calls the last segment as a
    ''' method on the reached object and returns its return value, which is Nothing for a Sub.
    ''' </summary>
    Public Shared Function InvokeMethod(ByVal obj As Object, ByVal ObjectPath As String, Optional ByVal parameters() As Object = Nothing, Optional ByVal showErrorMsg As Boolean = False) As Object
        Dim paths() As String = ObjectPath.Split("."c)
        Dim result As Object = obj
        If result Is Nothing Then
            If showErrorMsg Then MsgBox("obj ist Nothing.")
            Return Nothing
        End If
        Dim index As Integer
        For index = 0 To paths.Length - 2
            Dim oType As Type = result.GetType
            Dim oTypes() As System.Reflection.MemberInfo = oType.GetMember(paths(index), System.Reflection.BindingFlags.Instance Or System.Reflection.BindingFlags.Static Or System.Reflection.BindingFlags.Public Or System.Reflection.BindingFlags.NonPublic)

            If oTypes Is Nothing OrElse oTypes.Length < 1 Then
                If showErrorMsg Then
                    Dim sMsg As String = "Der ObjectPath=" & """" & ObjectPath & """" & " wurde nicht gefunden."
                    sMsg &= vbCrLf & vbCrLf & """OBJECT"
                    For tmpIndex As Integer = 0 To index - 1
                        sMsg &= "." & paths(tmpIndex)
                    Next
                    sMsg &= """ hat keine Member."
                    MsgBox(sMsg)
                End If
                Return Nothing
            End If


            Dim oType0 As MemberInfo = oTypes(0)

            Select Case oType0.MemberType
                Case MemberTypes.Field
                    Dim info As FieldInfo = oType.GetField(paths(index), System.Reflection.BindingFlags.Instance Or System.Reflection.BindingFlags.Static Or System.Reflection.BindingFlags.Public Or System.Reflection.BindingFlags.NonPublic)
                    If info Is Nothing Then
                        If showErrorMsg Then
                            Dim sMsg As String = "Der ObjectPath=" & """" & ObjectPath & """" & " wurde nicht gefunden."
                            sMsg &= vbCrLf & vbCrLf & "Das Field """ & "OBJECT"
                            For tmpIndex As Integer = 0 To index
                                sMsg &= "." & paths(tmpIndex)
                            Next
                            sMsg &= """ wurde nicht gefunden."
                            MsgBox(sMsg)
                        End If
                        Return Nothing
                    End If
                    result = info.GetValue(result)
                Case MemberTypes.Property
                    Dim info As PropertyInfo = oType.GetProperty(paths(index), System.Reflection.BindingFlags.Instance Or System.Reflection.BindingFlags.Static Or System.Reflection.BindingFlags.Public Or System.Reflection.BindingFlags.NonPublic)
                    If info Is Nothing Then
                        If showErrorMsg Then
                            Dim sMsg As String = "Der ObjectPath=" & """" & ObjectPath & """" & " wurde nicht gefunden."
                            sMsg &= vbCrLf & vbCrLf & "Die Property """ & "OBJECT"
                            For tmpIndex As Integer = 0 To index
                                sMsg &= "." & paths(tmpIndex)
                            Next
                            sMsg &= """ wurde nicht gefunden."
                            MsgBox(sMsg)
                        End If
                        Return Nothing
                    End If
                    result = info.GetValue(result, Nothing)
            End Select
            If result Is Nothing Then
                If showErrorMsg Then
                    Dim sMsg As String = "Der ObjectPath=" & """" & ObjectPath & """" & " wurde nicht gefunden."
                    sMsg &= vbCrLf & vbCrLf & """OBJECT"
                    For tmpIndex As Integer = 0 To index
                        sMsg &= "." & paths(tmpIndex)
                    Next
                    sMsg &= """ ist Nothing."
                    MsgBox(sMsg)
                End If
                Return Nothing
            End If
        Next
        index = paths.Length - 1
        Dim resultType As Type = result.GetType
        ' Looking up by name alone throws AmbiguousMatchException when the method is overloaded,
        ' so only methods with a single overload of that name can be called.
        Dim resultinfo As [MethodInfo] = resultType.GetMethod(paths(index), System.Reflection.BindingFlags.Instance Or System.Reflection.BindingFlags.Static Or System.Reflection.BindingFlags.Public Or System.Reflection.BindingFlags.NonPublic)
        If resultinfo Is Nothing Then
            If showErrorMsg Then
                Dim sMsg As String = "Der ObjectPath=" & """" & ObjectPath & """" & " wurde nicht gefunden."
                sMsg &= vbCrLf & vbCrLf & "Die Methode """ & "OBJECT"
                For tmpIndex As Integer = 0 To index
                    sMsg &= "." & paths(tmpIndex)
                Next
                ' The "()" suffix marks the last segment as a method in the message, e.g.
                ' "OBJECT.A.Refresh()".
                sMsg &= "()"" wurde nicht gefunden."
                MsgBox(sMsg)
            End If
            Return Nothing
        End If
        ' The parameters must match the method's signature in count and in convertible types or
        ' Invoke throws; Nothing suits a parameterless method, and exceptions from the called
        ' method arrive wrapped in TargetInvocationException.
        Return resultinfo.Invoke(result, parameters)
    End Function

    ''' <summary>
    ''' Reports whether t is ICollection(Of T) itself or implements it for some T; the first check
    ''' is needed because GetInterfaces on an interface type does not list the interface itself, so
    ''' a property declared as ICollection(Of T) would otherwise be missed.
    ''' </summary>
    Private Shared Function IsGenericCollection(ByVal t As Type) As Boolean
        If t.IsGenericType AndAlso t.GetGenericTypeDefinition() Is GetType(System.Collections.Generic.ICollection(Of )) Then Return True
        For Each itf As Type In t.GetInterfaces()
            If itf.IsGenericType AndAlso itf.GetGenericTypeDefinition() Is GetType(System.Collections.Generic.ICollection(Of )) Then Return True
        Next
        Return False
    End Function

End Class
