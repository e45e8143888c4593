''' <summary>
''' Resolves dot-separated member paths on an object at runtime through reflection, and attaches or
''' detaches event handlers by name. GetObject walks every segment of the path and returns the last
''' value; GetField, GetProperty and InvokeMethod walk all but the last segment the same way, then
''' look up a field, property or method on the object reached. Each step takes the first member
''' GetMember returns for the segment's name and reads it as a field or property. The walk stops
''' with Nothing at the first missing member or Nothing value, showing a message box first only when
''' showErrorMsg is set. TryAddEventHandler and TryRemoveEventHandler build their delegate through
''' TryGetEventHandler, which depends on TryGetEvent and TryGetEventHandlerMethod; exceptions in
''' these helpers are logged through ActGlobal.WriteToACTEventLog and reported as False.
''' </summary>
Public Class Reflect

	''' <summary>
	''' Follows every segment from obj and returns the final value: "A.B" reads member A of obj,
	''' then member B of that value. Exceptions thrown by property getters are not caught here and
	''' reach the caller.
	''' </summary>
	Public Shared Function GetObject(ByVal obj As Object, ByVal ObjectPath As String, Optional showErrorMsg As Boolean = False) As Object
		' Only "." separates segments, and no index syntax is parsed here, so "Items(2)" is looked
		' up as a member with that literal name.
		Dim parts() As String = ObjectPath.Split(New [Char]() {"."c})
		Dim memberInfo As System.Reflection.MemberInfo
		Dim memberInfos() As System.Reflection.MemberInfo
		Dim fieldInfo As System.Reflection.FieldInfo
		Dim propertyInfo As System.Reflection.PropertyInfo
		Dim result As Object

		result = obj
		If result Is Nothing Then
			If showErrorMsg Then
				Dim msg As String
				msg = "obj ist Nothing."
				MsgBox(msg)
			End If
			Return Nothing
		End If

		Dim objType As Type
		Dim intPartIndex As Integer
		For intPartIndex = 0 To parts.Length - 1
			' The type is read again on each pass because result now holds the previous segment's
			' value, and it is the runtime type, so members declared only on a derived class are
			' still found.
			objType = result.GetType()
			' Instance, static, public and non-public members are all searched, so private fields
			' resolve too. GetMember can return several entries for one name, and only the first
			' is examined below.
			memberInfos = objType.GetMember(parts(intPartIndex), Reflection.BindingFlags.Instance Or Reflection.BindingFlags.Static Or Reflection.BindingFlags.Public Or Reflection.BindingFlags.NonPublic)
			If memberInfos Is Nothing OrElse memberInfos.Length < 1 Then
				If showErrorMsg Then
					Dim msg As String
					msg = "Der ObjectPath=""" & ObjectPath & """ wurde nicht gefunden."
					msg += vbNewLine & vbNewLine
					msg += """OBJECT"
					Dim intDisplayIndex As Integer
					' The path shown stops before the current segment, naming the object that
					' lacks the member; at the first segment it shows just "OBJECT".
					For intDisplayIndex = 0 To intPartIndex - 1
						msg += "." & parts(intDisplayIndex)
					Next intDisplayIndex
					msg += """ hat keine Member."
					MsgBox(msg)
				End If
				Return Nothing
			End If

			memberInfo = memberInfos(0)

			' Methods, events, nested types and any other member kinds fall into Case Else and end
			' the walk.
			Select Case memberInfo.MemberType
				Case Reflection.MemberTypes.Field
					fieldInfo = objType.GetField(parts(intPartIndex), Reflection.BindingFlags.Instance Or Reflection.BindingFlags.Static Or Reflection.BindingFlags.Public Or Reflection.BindingFlags.NonPublic)
					If fieldInfo Is Nothing Then
						If showErrorMsg Then
							Dim msg As String
							msg = "Der ObjectPath=""" & ObjectPath & """ wurde nicht gefunden."
							msg += vbNewLine & vbNewLine
							msg += "Das Field ""OBJECT"
							Dim intDisplayIndex As Integer
							For intDisplayIndex = 0 To intPartIndex
								msg += "." & parts(intDisplayIndex)
							Next intDisplayIndex
							msg += """ wurde nicht gefunden."
							MsgBox(msg)
						End If
						Return Nothing
					End If
					' For a static field the instance argument is ignored by GetValue, so static
					' and instance fields are read the same way.
					result = fieldInfo.GetValue(result)
				Case Reflection.MemberTypes.Property
					propertyInfo = objType.GetProperty(parts(intPartIndex), Reflection.BindingFlags.Instance Or Reflection.BindingFlags.Static Or Reflection.BindingFlags.Public Or Reflection.BindingFlags.NonPublic)
					If propertyInfo Is Nothing Then
						If showErrorMsg Then
							Dim msg As String
							msg = "Der ObjectPath=""" & ObjectPath & """ wurde nicht gefunden."
							msg += vbNewLine & vbNewLine
							msg += "Die Property ""OBJECT"
							Dim intDisplayIndex As Integer
							For intDisplayIndex = 0 To intPartIndex
								msg += "." & parts(intDisplayIndex)
							Next intDisplayIndex
							msg += """ wurde nicht gefunden."
							MsgBox(msg)
						End If
						Return Nothing
					End If
					' No index arguments are passed, so a property that needs parameters cannot be
					' read through this path.
					result = propertyInfo.GetValue(result, Nothing)
				Case Else
					If showErrorMsg Then
						MsgBox("Der ObjectPath=""" & ObjectPath & """ wurde nicht gefunden.")
					End If
					Return Nothing
			End Select
			' A Nothing value must stop the walk before the next GetType call. At the last segment
			' a Nothing value also returns Nothing, so to the caller it looks the same as a path
			' that was not found.
			If result Is Nothing Then
				If showErrorMsg Then
					Dim msg As String
					msg = "Der ObjectPath=""" & ObjectPath & """ wurde nicht gefunden."
					msg += vbNewLine & vbNewLine
					msg += """OBJECT"
					Dim intDisplayIndex As Integer
					For intDisplayIndex = 0 To intPartIndex
						msg += "." & parts(intDisplayIndex)
					Next intDisplayIndex
					msg += """ ist Nothing."
					MsgBox(msg)
				End If
				Return Nothing
			End If
		Next intPartIndex
		Return result
	End Function

	''' <summary>
	''' Reads every segment except the last as a value, then returns the FieldInfo of the last
	''' segment on the runtime type reached, not its value. For "A.B" it reads A from obj and
	''' returns B's FieldInfo; the caller needs the owning object to call GetValue or SetValue, and
	''' this method does not return it.
	''' </summary>
	Public Shared Function GetField(ByVal obj As Object, ByVal ObjectPath As String, Optional showErrorMsg As Boolean = False) As System.Reflection.FieldInfo
		Dim parts() As String = ObjectPath.Split(New [Char]() {"."c})
		Dim memberInfo As System.Reflection.MemberInfo
		Dim memberInfos() As System.Reflection.MemberInfo
		Dim fieldInfo As System.Reflection.FieldInfo
		Dim propertyInfo As System.Reflection.PropertyInfo
		Dim result As Object
		Dim msg As String = String.Empty

		result = obj
		If result Is Nothing Then
			If showErrorMsg Then
				msg = "Obj is nothing."
				MsgBox(msg)
			End If
			Return Nothing
		End If

		Dim objType As Type
		Dim intPartIndex As Integer
		' With a one-segment path the range 0 To -1 is empty, so the field is looked up directly
		' on obj's type.
		For intPartIndex = 0 To parts.Length - 2
			objType = result.GetType()
			memberInfos = objType.GetMember(parts(intPartIndex), Reflection.BindingFlags.Instance Or Reflection.BindingFlags.Static Or Reflection.BindingFlags.Public Or Reflection.BindingFlags.NonPublic)
			If memberInfos Is Nothing OrElse memberInfos.Length < 1 Then
				If showErrorMsg Then
					' Passing intPartIndex - 1 names the parent path; at the first segment that is
					' -1, which GetObjectPathFromArray turns into an empty string.
					msg = GetErrorMessageUnableToFindObjectPath(ObjectPath, "The <Object>{0} have no MemberInfos.", parts, intPartIndex - 1)
					MsgBox(msg)
				End If
				Return Nothing
			End If

			memberInfo = memberInfos(0)
			Select Case memberInfo.MemberType
				Case Reflection.MemberTypes.Field
					fieldInfo = objType.GetField(parts(intPartIndex), Reflection.BindingFlags.Instance Or Reflection.BindingFlags.Static Or Reflection.BindingFlags.Public Or Reflection.BindingFlags.NonPublic)
					If fieldInfo Is Nothing Then
						If showErrorMsg Then
							msg = GetErrorMessageUnableToFindObjectPath(ObjectPath, "Unable to find FieldInfo <Object>{0}.", parts, intPartIndex)
							MsgBox(msg)
						End If
						Return Nothing
					End If
					result = fieldInfo.GetValue(result)
				Case Reflection.MemberTypes.Property
					propertyInfo = objType.GetProperty(parts(intPartIndex), Reflection.BindingFlags.Instance Or Reflection.BindingFlags.Static Or Reflection.BindingFlags.Public Or Reflection.BindingFlags.NonPublic)
					If propertyInfo Is Nothing Then
						If showErrorMsg Then
							msg = GetErrorMessageUnableToFindObjectPath(ObjectPath, "Unable to find PropertyInfo <Object>{0}.", parts, intPartIndex)
							MsgBox(msg)
						End If
						Return Nothing
					End If
					result = propertyInfo.GetValue(result, Nothing)
				Case Else
					If showErrorMsg Then
						msg = GetErrorMessageUnableToFindObjectPath(ObjectPath, "Unable to find FieldInfo or PropertyInfo <Object>{0}.", parts, intPartIndex)
						MsgBox(msg)
					End If
					Return Nothing
			End Select
			If result Is Nothing Then
				If showErrorMsg Then
					msg = GetErrorMessageUnableToFindObjectPath(ObjectPath, "The <Object>{0} is nothing.", parts, intPartIndex)
					MsgBox(msg)
				End If
				Return Nothing
			End If
		Next intPartIndex

		intPartIndex = parts.Length - 1
		objType = result.GetType()
		' The last segment must be a field: a property with that name makes this lookup return
		' Nothing.
		fieldInfo = objType.GetField(parts(intPartIndex), Reflection.BindingFlags.Instance Or Reflection.BindingFlags.Static Or Reflection.BindingFlags.Public Or Reflection.BindingFlags.NonPublic)
		If fieldInfo Is Nothing Then
			If showErrorMsg Then
				msg = GetErrorMessageUnableToFindObjectPath(ObjectPath, "Unable to find FieldInfo <Object>{0}.", parts, intPartIndex)
				MsgBox(msg)
			End If
			Return Nothing
		End If

		Return fieldInfo
	End Function

	''' <summary>
	''' Works like GetField but returns the PropertyInfo of the last segment, and any earlier
	''' segment may carry an index in parentheses, such as "Items(2)" or "Items(Key)". If the caller
	''' passes a non-Nothing PropertiesObject, it receives the object that owns the final property,
	''' which is needed to read or write through the returned PropertyInfo.
	''' </summary>
	Public Shared Function GetProperty(ByVal obj As Object, ByVal ObjectPath As String, Optional showErrorMsg As Boolean = False, Optional ByRef PropertiesObject As Object = Nothing) As System.Reflection.PropertyInfo
		Dim parts() As String = ObjectPath.Split(New [Char]() {"."c})
		Dim memberInfo As System.Reflection.MemberInfo
		Dim memberInfos() As System.Reflection.MemberInfo
		Dim fieldInfo As System.Reflection.FieldInfo
		Dim propertyInfo As System.Reflection.PropertyInfo
		Dim result As Object
		Dim msg As String = String.Empty
		Dim objType As Type
		Dim item As Object
		Dim strIndex As String
		Dim intIndex As Integer
		Dim element As Object
		Dim intCount As Integer
		Dim intIndexLeft As Integer
		Dim intIndexRight As Integer

		result = obj
		If result Is Nothing Then
			If showErrorMsg Then
				msg = "obj ist nothing."
				MsgBox(msg)
			End If
			Return Nothing
		End If

		Dim intPartIndex As Integer
		For intPartIndex = 0 To parts.Length - 2
			objType = result.GetType()
			strIndex = parts(intPartIndex)
			' "(" must come after position 0 and ")" at least two characters later, so "Items()"
			' and "(2)" are treated as plain names. For "Items(2)" left is 5 and right is 7, so
			' Substring(6, 1) gives "2". Text after ")" is ignored.
			intIndexLeft = strIndex.IndexOf("("c)
			intIndexRight = strIndex.IndexOf(")"c)
			If intIndexLeft > 0 And intIndexRight > (intIndexLeft + 1) Then
				strIndex = strIndex.Substring(intIndexLeft + 1, intIndexRight - intIndexLeft - 1)
				' Text that is not an integer becomes a string key: "Items(abc)" gives item "abc".
				' "Items(-1)" parses to -1, which no element count ever matches, so that walk ends
				' with Nothing.
				If Not Integer.TryParse(strIndex, intIndex) Then
					item = strIndex
				Else
					item = intIndex
				End If
				strIndex = parts(intPartIndex)
				' The member name is the text before "(", so "Items(2)" is looked up as "Items".
				strIndex = strIndex.Substring(0, intIndexLeft)
			Else
				' Resetting item on every pass keeps an index from an earlier segment from being
				' applied to this one.
				item = Nothing
			End If
			memberInfos = objType.GetMember(strIndex, Reflection.BindingFlags.Instance Or Reflection.BindingFlags.Static Or Reflection.BindingFlags.Public Or Reflection.BindingFlags.NonPublic)
			If memberInfos Is Nothing OrElse memberInfos.Length < 1 Then
				If showErrorMsg Then
					msg = GetErrorMessageUnableToFindObjectPath(ObjectPath, "The <Object>{0} have no MemberInfos.", parts, intPartIndex - 1)
					MsgBox(msg)
				End If
				Return Nothing
			End If

			memberInfo = memberInfos(0)
			Select Case memberInfo.MemberType
				Case Reflection.MemberTypes.Field
					fieldInfo = objType.GetField(strIndex, Reflection.BindingFlags.Instance Or Reflection.BindingFlags.Static Or Reflection.BindingFlags.Public Or Reflection.BindingFlags.NonPublic)
					If fieldInfo Is Nothing Then
						If showErrorMsg Then
							msg = GetErrorMessageUnableToFindObjectPath(ObjectPath, "Unable to find FieldInfo <Object>{0}.", parts, intPartIndex)
							MsgBox(msg)
						End If
						Return Nothing
					End If
					result = fieldInfo.GetValue(result)
					If item IsNot Nothing Then
						' For a field, GetIndexedItem applies the index: a string key goes through
						' Item, and an integer selects that position in enumeration order.
						result = GetIndexedItem(result, item)
					End If
				Case Reflection.MemberTypes.Property
					propertyInfo = objType.GetProperty(strIndex, Reflection.BindingFlags.Instance Or Reflection.BindingFlags.Static Or Reflection.BindingFlags.Public Or Reflection.BindingFlags.NonPublic)
					If propertyInfo Is Nothing Then
						If showErrorMsg Then
							msg = GetErrorMessageUnableToFindObjectPath(ObjectPath, "Unable to find PropertyInfo <Object>{0}.", parts, intPartIndex)
							MsgBox(msg)
						End If
						Return Nothing
					End If
					If item Is Nothing Then
						result = propertyInfo.GetValue(result, Nothing)
					Else
						' For collection properties a numeric index counts elements during
						' enumeration, and a string key is read through Item. "Items(2)" takes
						' the third element yielded. Other properties get the item passed as an
						' indexer argument.
						If GetType(System.Collections.ICollection).IsAssignableFrom(propertyInfo.PropertyType) OrElse _
								IsGenericCollection(propertyInfo.PropertyType) Then

							If TypeOf item Is String Then
								result = GetIndexedItem(propertyInfo.GetValue(result, Nothing), item)
								GoTo MEMBERTYPE_PROPERTY_EXIT_FOR
							End If
							intCount = 0
							' intIndex still holds the number parsed at the TryParse above, since
							' item is an integer only when that parse succeeded.
							For Each element In CType(propertyInfo.GetValue(result, Nothing), System.Collections.IEnumerable)
								If intCount = intIndex Then
									result = element
									GoTo MEMBERTYPE_PROPERTY_EXIT_FOR
								End If
								intCount += 1
							Next
							' If the index is past the end, result becomes Nothing, and the check
							' after the Select turns that into a failed lookup.
							result = Nothing
MEMBERTYPE_PROPERTY_EXIT_FOR:
						Else
							' Here item is passed as the property's indexer argument. An argument
							' of the wrong type makes GetValue throw, and that exception is not
							' caught.
							result = propertyInfo.GetValue(result, New Object() {item})
						End If
					End If
				Case Else
					If showErrorMsg Then
						msg = GetErrorMessageUnableToFindObjectPath(ObjectPath, "Unable to find FieldInfo or PropertyInfo <Object>{0}.", parts, intPartIndex)
						MsgBox(msg)
					End If
					Return Nothing
			End Select
			If result Is Nothing Then
				If showErrorMsg Then
					msg = GetErrorMessageUnableToFindObjectPath(ObjectPath, "The <Object>{0} is nothing.", parts, intPartIndex)
					MsgBox(msg)
				End If
				Return Nothing
			End If
		Next intPartIndex

		intPartIndex = parts.Length - 1
		objType = result.GetType()
		' PropertiesObject is replaced only when the caller passed a non-Nothing value, so a
		' caller must seed it with any object to get the owner back; the default Nothing is left
		' as it is.
		If Not PropertiesObject Is Nothing Then
			PropertiesObject = result
		End If
		' The last segment is not parsed for parentheses, so an index written there stays part of
		' the name and the lookup fails.
		propertyInfo = objType.GetProperty(parts(intPartIndex), Reflection.BindingFlags.Instance Or Reflection.BindingFlags.Static Or Reflection.BindingFlags.Public Or Reflection.BindingFlags.NonPublic)
		If propertyInfo Is Nothing Then
			If showErrorMsg Then
				msg = GetErrorMessageUnableToFindObjectPath(ObjectPath, "The PropertyInfo <Object>{0} is nothing.", parts, intPartIndex)
				MsgBox(msg)
			End If
			Return Nothing
		End If

		Return propertyInfo
	End Function

	''' <summary>
	''' Walks all but the last segment as values, then calls the method named by the last segment on
	''' the object reached and returns its return value, which is Nothing for a Sub. Exceptions from
	''' the method itself come back wrapped in TargetInvocationException and are not caught.
	''' </summary>
	Public Shared Function InvokeMethod(ByVal obj As Object, ByVal ObjectPath As String, Optional ByVal parameters() As Object = Nothing, Optional showErrorMsg As Boolean = False) As Object
		Dim parts() As String = ObjectPath.Split(New [Char]() {"."c})
		Dim memberInfo As System.Reflection.MemberInfo
		Dim memberInfos() As System.Reflection.MemberInfo
		Dim fieldInfo As System.Reflection.FieldInfo
		Dim propertyInfo As System.Reflection.PropertyInfo
		Dim result As Object
		Dim msg As String = String.Empty
		Dim methods() As System.Reflection.MethodInfo
		Dim paramInfos() As System.Reflection.ParameterInfo
		Dim method As System.Reflection.MethodInfo

		result = obj
		If result Is Nothing Then
			If showErrorMsg Then
				msg = "obj ist Nothing."
				MsgBox(msg)
			End If
			Return Nothing
		End If

		Dim objType As Type
		Dim intPartIndex As Integer
		Dim methodIndex As Integer

		For intPartIndex = 0 To parts.Length - 2
			objType = result.GetType()
			memberInfos = objType.GetMember(parts(intPartIndex), Reflection.BindingFlags.Instance Or Reflection.BindingFlags.Static Or Reflection.BindingFlags.Public Or Reflection.BindingFlags.NonPublic)
			If memberInfos Is Nothing OrElse memberInfos.Length < 1 Then
				If showErrorMsg Then
					msg = GetErrorMessageUnableToFindObjectPath(ObjectPath, "The <Object>{0} have no MemberInfos.", parts, intPartIndex - 1)
					MsgBox(msg)
				End If
				Return Nothing
			End If

			memberInfo = memberInfos(0)
			Select Case memberInfo.MemberType
				Case Reflection.MemberTypes.Field
					fieldInfo = objType.GetField(parts(intPartIndex), Reflection.BindingFlags.Instance Or Reflection.BindingFlags.Static Or Reflection.BindingFlags.Public Or Reflection.BindingFlags.NonPublic)
					If fieldInfo Is Nothing Then
						If showErrorMsg Then
							msg = GetErrorMessageUnableToFindObjectPath(ObjectPath, "Unable to find FieldInfo <Object>{0}.", parts, intPartIndex)
							MsgBox(msg)
						End If
						Return Nothing
					End If
					result = fieldInfo.GetValue(result)
				Case Reflection.MemberTypes.Property
					propertyInfo = objType.GetProperty(parts(intPartIndex), Reflection.BindingFlags.Instance Or Reflection.BindingFlags.Static Or Reflection.BindingFlags.Public Or Reflection.BindingFlags.NonPublic)
					If propertyInfo Is Nothing Then
						If showErrorMsg Then
							msg = GetErrorMessageUnableToFindObjectPath(ObjectPath, "Unable to find PropertyInfo <Object>{0}.", parts, intPartIndex)
							MsgBox(msg)
						End If
						Return Nothing
					End If
					result = propertyInfo.GetValue(result, Nothing)
				Case Else
					If showErrorMsg Then
						msg = GetErrorMessageUnableToFindObjectPath(ObjectPath, "Unable to find FieldInfo or PropertyInfo <Object>{0}.", parts, intPartIndex)
						MsgBox(msg)
					End If
					Return Nothing
			End Select
			If result Is Nothing Then
				If showErrorMsg Then
					msg = GetErrorMessageUnableToFindObjectPath(ObjectPath, "The <Object>{0} is nothing.", parts, intPartIndex)
					MsgBox(msg)
				End If
				Return Nothing
			End If
		Next intPartIndex

		intPartIndex = parts.Length - 1
		objType = result.GetType()
		' All methods are fetched and matched below by name, ignoring case, and by parameter count
		' only; parameter types are never compared, so the first overload in GetMethods order with
		' the right count wins. With parameters {1, "x"}, the first method of that name with two
		' parameters is chosen, whatever its types.
		methods = objType.GetMethods(Reflection.BindingFlags.Instance Or Reflection.BindingFlags.Static Or Reflection.BindingFlags.Public Or Reflection.BindingFlags.NonPublic)
		method = Nothing
		If methods Is Nothing OrElse methods.Length = 0 Then
			If showErrorMsg Then
				msg = GetErrorMessageUnableToFindObjectPath(ObjectPath, "Unable to find MethodInfo <Object>{0}().", parts, intPartIndex)
				MsgBox(msg)
			End If
			Return Nothing
		End If

		For methodIndex = 0 To methods.Length - 1
			If String.Compare(methods(methodIndex).Name, parts(intPartIndex), True) = 0 Then
				paramInfos = methods(methodIndex).GetParameters()

				' Nothing and an empty array both mean a call without arguments, and then only a
				' parameterless overload can match.
				If parameters Is Nothing OrElse parameters.Length = 0 Then
					If paramInfos Is Nothing OrElse paramInfos.Length = 0 Then
						method = methods(methodIndex)
						Exit For
					End If
				Else
					If Not paramInfos Is Nothing AndAlso paramInfos.Length <> 0 Then
						If paramInfos.Length = parameters.Length Then
							method = methods(methodIndex)
							Exit For
						End If
					End If
				End If
			End If
		Next methodIndex

		If method Is Nothing Then
			If showErrorMsg Then
				msg = GetErrorMessageUnableToFindObjectPath(ObjectPath, "Unable to find MethodInfo <Object>{0}().", parts, intPartIndex)
				MsgBox(msg)
			End If
			Return Nothing
		End If

		' For a static method the result instance is ignored by Invoke.
		Return method.Invoke(result, parameters)
	End Function

	''' <summary>
	''' Looks for an instance event, public or not, on the runtime type; static events are not
	''' searched. If oObject is Nothing, the GetType call throws, and the Catch logs it and returns
	''' False.
	''' </summary>
	Public Shared Function TryGetEvent(oObject As Object, EventName As String, ByRef oEvent As System.Reflection.EventInfo) As Boolean
		Try
			oEvent = oObject.GetType().GetEvent(EventName, Reflection.BindingFlags.Instance Or Reflection.BindingFlags.Public Or Reflection.BindingFlags.NonPublic)
			Return (oEvent IsNot Nothing)
		Catch ex As Exception
			ActGlobal.WriteToACTEventLog("SybeVel", EventLogEntryType.Warning, ex.ToString())
			Return False
		End Try
	End Function

	''' <summary>
	''' Finds an instance method whose name matches regardless of case and whose parameter list is
	''' searched as (Object, EventArgs), the common event-handler shape.
	''' </summary>
	Public Shared Function TryGetEventHandlerMethod(oObject As Object, HandlerMethodName As String, ByRef oMethod As System.Reflection.MethodInfo) As Boolean
		Try
			oMethod = oObject.GetType().GetMethod(HandlerMethodName, Reflection.BindingFlags.IgnoreCase Or Reflection.BindingFlags.Instance Or Reflection.BindingFlags.Public Or Reflection.BindingFlags.NonPublic, Nothing, _
					New Type() {GetType(Object), GetType(EventArgs)}, Nothing)
			Return (oMethod IsNot Nothing)
		Catch ex As Exception
			ActGlobal.WriteToACTEventLog("SybeVel", EventLogEntryType.Warning, ex.ToString())
			Return False
		End Try
	End Function

	''' <summary>
	''' Binds the handler method to oHandlerObject as a delegate of the event's own handler type.
	''' Delegate parameter contravariance lets a method taking EventArgs bind to a delegate whose
	''' arguments derive from EventArgs. An incompatible signature makes CreateDelegate throw,
	''' because throwOnBindFailure is True; this is logged and returned as False.
	''' </summary>
	Public Shared Function TryGetEventHandler(oEventObject As Object, EventName As String, oHandlerObject As Object, HandlerMethodName As String, ByRef EventHandler As [Delegate]) As Boolean
		Dim oEvent As Reflection.EventInfo = Nothing
		Dim oMethod As Reflection.MethodInfo = Nothing
		Dim result As Boolean = False

		' EventHandler is cleared first, so every False return leaves it Nothing.
		EventHandler = Nothing
		If Not TryGetEvent(oEventObject, EventName, oEvent) Then
			Return result
		End If
		If Not TryGetEventHandlerMethod(oHandlerObject, HandlerMethodName, oMethod) Then
			Return result
		End If

		Try
			EventHandler = [Delegate].CreateDelegate(oEvent.EventHandlerType, oHandlerObject, oMethod, True)
		Catch ex As Exception
			ActGlobal.WriteToACTEventLog("SybeVel", EventLogEntryType.Warning, ex.ToString())
			Return result
		End Try
		result = True

		Return result
	End Function

	''' <summary>
	''' The event is looked up here for AddEventHandler, and TryGetEventHandler looks it up again
	''' with the same arguments. Each call builds a new delegate, so calling this twice subscribes
	''' the handler twice.
	''' </summary>
	Public Shared Function TryAddEventHandler(oEventObject As Object, EventName As String, oHandlerObject As Object, HandlerMethodName As String) As Boolean
		Dim oEvent As Reflection.EventInfo = Nothing
		Dim EventHandler As [Delegate] = Nothing

		If Not TryGetEvent(oEventObject, EventName, oEvent) Then
			Return False
		End If
		If Not TryGetEventHandler(oEventObject, EventName, oHandlerObject, HandlerMethodName, EventHandler) Then
			Return False
		End If

		Try
			oEvent.AddEventHandler(oEventObject, EventHandler)
		Catch ex As Exception
			ActGlobal.WriteToACTEventLog("SybeVel", EventLogEntryType.Warning, ex.ToString())
			Return False
		End Try

		Return True
	End Function

	''' <summary>
	''' Removal works with a newly built delegate because delegates with the same target and method
	''' compare equal. True only means RemoveEventHandler did not throw, not that a subscription
	''' existed.
	''' </summary>
	Public Shared Function TryRemoveEventHandler(oEventObject As Object, EventName As String, oHandlerObject As Object, HandlerMethodName As String) As Boolean
		Dim oEvent As Reflection.EventInfo = Nothing
		Dim EventHandler As [Delegate] = Nothing

		If Not TryGetEvent(oEventObject, EventName, oEvent) Then
			Return False
		End If
		If Not TryGetEventHandler(oEventObject, EventName, oHandlerObject, HandlerMethodName, EventHandler) Then
			Return False
		End If

		Try
			oEvent.RemoveEventHandler(oEventObject, EventHandler)
		Catch ex As Exception
			ActGlobal.WriteToACTEventLog("SybeVel", EventLogEntryType.Warning, ex.ToString())
			Return False
		End Try

		Return True
	End Function

	''' <summary>
	''' Returns True when t is ICollection(Of T) itself, for example a property declared as that
	''' interface, or when t implements it, as List(Of String) does. The first check is needed
	''' because GetInterfaces on an interface type does not list the interface itself.
	''' </summary>
	Private Shared Function IsGenericCollection(ByVal t As Type) As Boolean
		Dim genericCollection As Type = GetType(System.Collections.Generic.ICollection(Of ))
		If t.IsGenericType AndAlso t.GetGenericTypeDefinition() Is genericCollection Then
			Return True
		End If
		For Each iface As Type In t.GetInterfaces()
			If iface.IsGenericType AndAlso iface.GetGenericTypeDefinition() Is genericCollection Then
				Return True
			End If
		Next
		Return False
	End Function

	''' <summary>
	''' A string key is read through a late-bound Get of "Item", so the collection must expose an
	''' Item member that accepts that key. An integer counts elements during enumeration: 0 is the
	''' first element yielded, and a position past the end returns Nothing.
	''' </summary>
	Private Shared Function GetIndexedItem(ByVal collection As Object, ByVal item As Object) As Object
		If TypeOf item Is String Then
			Return CallByName(collection, "Item", CallType.Get, item)
		End If
		Dim intCount As Integer = 0
		For Each element As Object In CType(collection, System.Collections.IEnumerable)
			If intCount = CInt(item) Then
				Return element
			End If
			intCount += 1
		Next
		Return Nothing
	End Function

	Private Shared Function GetErrorMessageUnableToFindObjectPath(ObjectPath As String, Message As String, ByVal aPath() As String, ByVal PathLevel As Integer) As String
		' Message carries a {0} placeholder for the partial path. For ObjectPath "A.B.C", Message
		' "The <Object>{0} is nothing." and PathLevel 1, the result is "Unable to find ObjectPath
		' 'A.B.C'." followed by a new line and "The <Object>.A.B is nothing."
		Return String.Format("Unable to find ObjectPath '{0}'.", ObjectPath) & vbNewLine & String.Format(Message, GetObjectPathFromArray(aPath, PathLevel))
	End Function

	''' <summary>
	''' Joins segments 0 through PathLevel, each with a leading ".", so "A.B.C" at level 1 gives
	''' ".A.B". A PathLevel past the end is clamped to the last index, and a negative one makes the
	''' loop run zero times, giving an empty string.
	''' </summary>
	Private Shared Function GetObjectPathFromArray(ByVal aPath() As String, ByVal PathLevel As Integer) As String
		Dim builder As New System.Text.StringBuilder()
		Dim index As Integer

		If PathLevel > aPath.Length - 1 Then
			PathLevel = aPath.Length - 1
		End If

		For index = 0 To PathLevel
			builder.Append(".")
			builder.Append(aPath(index))
		Next index

		Return builder.ToString()
	End Function

End Class
