' Supports syntax highlighting in a RichTextBox by producing escaped RTF text. The public
' Highlight methods build the keyword table on first use, use a shared flag to keep runs from
' overlapping, and pass the work to the doHighlight routines. The private helpers escape text for
' RTF, turn {!name} placeholders into highlighted runs depending on a list of known fields, and
' check dotted field references against an ACT region. Win32 SendMessage calls let the code stop
' repainting and save and restore the box's event mask around such work.
Imports System.Resources
Imports System.Reflection
Imports Act.Shared
Imports Act.Shared.Extensions
Imports Act.UI
Imports Act.UI.Core
Imports System.Text

Partial Public Class SyntaxHighlighter

    ''' <summary>
    ''' The box given to the constructor; HighlightRTB works on it, while HighlightFieldsRTB uses
    ''' the box passed in its own call.
    ''' </summary>
    Private _rtb As RichTextBox
    Private Const WM_SETREDRAW As Integer = &HB
    Private Const WM_USER As Integer = &H400
    Private Const EM_GETEVENTMASK As Integer = WM_USER + 59
    Private Const EM_SETEVENTMASK As Integer = WM_USER + 69
    ''' <summary>
    ''' Event mask saved by lockRTB and written back by unlockRTB; since it is one field, the two
    ''' calls must be paired and not nested, or an inner lock overwrites the saved value.
    ''' </summary>
    Private _eventMask As IntPtr = IntPtr.Zero
    ''' <summary>
    ''' Flag that is False while a highlight pass runs, so a call arriving during that pass does
    ''' nothing instead of starting another.
    ''' </summary>
    Private EnableHighlight As Boolean = True

    ''' <summary>
    ''' Two overloads of the same Win32 function: this one passes a Point by reference so the window
    ''' can write into it, the other passes lParam as a plain value and returns IntPtr.
    ''' </summary>
    Private Declare Function SendMessage Lib "user32.dll" Alias "SendMessage" (ByVal hwndLock As IntPtr, ByVal wMsg As Integer, ByVal wParam As Integer, ByRef pt As Point) As Integer
    Private Declare Function SendMessage Lib "user32.dll" Alias "SendMessage" (ByVal hwndLock As IntPtr, ByVal wMsg As Integer, ByVal wParam As Integer, ByVal lParam As IntPtr) As IntPtr
    Private Property RTBScrollPos(ByVal RTB As RichTextBox) As Point
        Get
            Dim scroll_Pos As Point = New Point
            ' The empty Point goes by reference, so whatever the window writes into it becomes the
            ' getter's result.
            SendMessage(RTB.Handle, &H4DD, 0, scroll_Pos)
            Return scroll_Pos
        End Get
        Set(ByVal value As Point)
            SendMessage(RTB.Handle, &H4DE, 0, value)
        End Set
    End Property
    ''' <summary>
    ''' Turns repainting off with WM_SETREDRAW 0 and stores the current event mask; unlockRTB must
    ''' follow or the box stays unpainted.
    ''' </summary>
    Private Sub lockRTB(ByVal RTB As RichTextBox)
        SendMessage(RTB.Handle, WM_SETREDRAW, 0, IntPtr.Zero)
        _eventMask = SendMessage(RTB.Handle, EM_GETEVENTMASK, 0, IntPtr.Zero)
    End Sub
    Private Sub unlockRTB(ByVal RTB As RichTextBox)
        ' The mask is restored before repainting is switched back on, so the box redraws with its
        ' events in their saved state.
        SendMessage(RTB.Handle, EM_SETEVENTMASK, 0, _eventMask)
        SendMessage(RTB.Handle, WM_SETREDRAW, 1, IntPtr.Zero)
    End Sub

    ''' <summary>
    ''' Maps each keyword in lowercase to its usual spelling; it is built on the first highlight
    ''' call, not in the constructor.
    ''' </summary>
    Private Keywords As Dictionary(Of String, String)

    Public Sub New(ByVal RTB As RichTextBox)
        _rtb = RTB
    End Sub

    Public Sub HighlightRTB(Optional ByVal fields As List(Of String) = Nothing)
        Try
            If Keywords Is Nothing Then createKeywords()

            If EnableHighlight Then
                ' The flag is cleared before the work and set again after it, so this pass runs
                ' alone; the Catch also sets it back, so one exception does not switch
                ' highlighting off for good.
                EnableHighlight = False
                doHighlightRTB(_rtb, fields)
                EnableHighlight = True
            End If
        Catch ex As Exception
            EnableHighlight = True
            ErrorMsgBox(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Uses the same guard and lazily built table as HighlightRTB, but passes the region and field
    ''' list on with the box given here.
    ''' </summary>
    Public Sub HighlightFieldsRTB(ByVal rtb As System.Windows.Forms.RichTextBox, ByVal oRegion As ActGlobal.ActRegion, ByVal fields As System.Collections.Generic.List(Of String))
        Try
            If Keywords Is Nothing Then createKeywords()

            If EnableHighlight Then
                EnableHighlight = False
                doHighlightFieldsRTB(rtb, oRegion, fields)
                EnableHighlight = True
            End If
        Catch ex As Exception
            EnableHighlight = True
            ErrorMsgBox(ex)
        End Try
    End Sub

    Private Sub createKeywords()
        Try
            ' Dictionary.Add throws on a repeated key; the Catch then reports it, and Keywords
            ' stays partly filled and is not rebuilt because it is no longer Nothing.
            Keywords = New Dictionary(Of String, String)

            Keywords.Add("addhandler", "AddHandler")
            Keywords.Add("addressof", "AddressOf")
            Keywords.Add("alias", "Alias")
            Keywords.Add("and", "And")
            Keywords.Add("andalso", "AndAlso")
            Keywords.Add("ansi", "Ansi")
            Keywords.Add("as", "As")
            Keywords.Add("assembly", "Assembly")
            Keywords.Add("auto", "Auto")
            Keywords.Add("boolean", "Boolean")
            Keywords.Add("byref", "ByRef")
            Keywords.Add("byte", "Byte")
            Keywords.Add("byval", "ByVal")
            Keywords.Add("call", "Call")
            Keywords.Add("case", "Case")
            Keywords.Add("catch", "Catch")
            Keywords.Add("cbool", "CBool")
            Keywords.Add("cbyte", "CByte")
            Keywords.Add("cchar", "CChar")
            Keywords.Add("cdate", "CDate")
            Keywords.Add("cdec", "CDec")
            Keywords.Add("cdbl", "CDbl")
            Keywords.Add("char", "Char")
            Keywords.Add("cint", "CInt")
            Keywords.Add("class", "Class")
            Keywords.Add("clng", "CLng")
            Keywords.Add("cobj", "CObj")
            Keywords.Add("const", "Const")
            Keywords.Add("cshort", "CShort")
            Keywords.Add("csng", "CSng")
            Keywords.Add("cstr", "CStr")
            Keywords.Add("ctype", "CType")
            Keywords.Add("date", "Date")
            Keywords.Add("decimal", "Decimal")
            Keywords.Add("declare", "Declare")
            Keywords.Add("default", "Default")
            Keywords.Add("delegate", "Delegate")
            Keywords.Add("dim", "Dim")
            Keywords.Add("directcast", "DirectCast")
            Keywords.Add("do", "Do")
            Keywords.Add("double", "Double")
            Keywords.Add("each", "Each")
            Keywords.Add("else", "Else")
            Keywords.Add("elseif", "ElseIf")
            Keywords.Add("end", "End")
            Keywords.Add("enum", "Enum")
            Keywords.Add("erase", "Erase")
            Keywords.Add("error", "Error")
            Keywords.Add("event", "Event")
            Keywords.Add("exit", "Exit")
            Keywords.Add("false", "False")
            Keywords.Add("finally", "Finally")
            Keywords.Add("for", "For")
            Keywords.Add("friend", "Friend")
            Keywords.Add("function", "Function")
            Keywords.Add("get", "Get")
            Keywords.Add("gettype", "GetType")
            Keywords.Add("gosub", "GoSub")
            Keywords.Add("goto", "GoTo")
            Keywords.Add("handles", "Handles")
            Keywords.Add("if", "If")
            Keywords.Add("implements", "Implements")
            Keywords.Add("imports", "Imports")
            Keywords.Add("in", "In")
            Keywords.Add("inherits", "Inherits")
            Keywords.Add("integer", "Integer")
            Keywords.Add("interface", "Interface")
            Keywords.Add("is", "Is")
            Keywords.Add("let", "Let")
            Keywords.Add("lib", "Lib")
            Keywords.Add("like", "Like")
            Keywords.Add("long", "Long")
            Keywords.Add("loop", "Loop")
            Keywords.Add("me", "Me")
            Keywords.Add("mod", "Mod")
            Keywords.Add("module", "Module")
            Keywords.Add("mustinherit", "MustInherit")
            Keywords.Add("mustoverride", "MustOverride")
            Keywords.Add("mybase", "MyBase")
            Keywords.Add("namespace", "Namespace")
            Keywords.Add("new", "New")
            Keywords.Add("next", "Next")
            Keywords.Add("not", "Not")
            Keywords.Add("nothing", "Nothing")
            Keywords.Add("notinheritable", "NotInheritable")
            Keywords.Add("notoverridable", "NotOverridable")
            Keywords.Add("object", "Object")
            Keywords.Add("on", "On")
            Keywords.Add("option", "Option")
            Keywords.Add("optional", "Optional")
            Keywords.Add("or", "Or")
            Keywords.Add("orelse", "OrElse")
            Keywords.Add("overloads", "Overloads")
            Keywords.Add("overridable", "Overridable")
            Keywords.Add("overrides", "Overrides")
            Keywords.Add("paramarray", "ParamArray")
            Keywords.Add("preserve", "Preserve")
            Keywords.Add("private", "Private")
            Keywords.Add("property", "Property")
            Keywords.Add("protected", "Protected")
            Keywords.Add("public", "Public")
            Keywords.Add("raiseevent", "RaiseEvent")
            Keywords.Add("readonly", "ReadOnly")
            Keywords.Add("redim", "ReDim")
            Keywords.Add("removehandler", "RemoveHandler")
            Keywords.Add("resume", "Resume")
            Keywords.Add("return", "Return")
            Keywords.Add("select", "Select")
            Keywords.Add("set", "Set")
            Keywords.Add("shadows", "Shadows")
            Keywords.Add("shared", "Shared")
            Keywords.Add("short", "Short")
            Keywords.Add("single", "Single")
            Keywords.Add("static", "Static")
            Keywords.Add("step", "Step")
            Keywords.Add("stop", "Stop")
            Keywords.Add("string", "String")
            Keywords.Add("structure", "Structure")
            Keywords.Add("sub", "Sub")
            Keywords.Add("synclock", "SyncLock")
            Keywords.Add("then", "Then")
            Keywords.Add("throw", "Throw")
            Keywords.Add("to", "To")
            Keywords.Add("true", "True")
            Keywords.Add("try", "Try")
            Keywords.Add("typeof", "TypeOf")
            Keywords.Add("unicode", "Unicode")
            Keywords.Add("until", "Until")
            Keywords.Add("variant", "Variant")
            Keywords.Add("when", "When")
            Keywords.Add("while", "While")
            Keywords.Add("with", "With")
            Keywords.Add("withevents", "WithEvents")
            Keywords.Add("writeonly", "WriteOnly")
            Keywords.Add("xor", "Xor")
        Catch ex As Exception
            ErrorMsgBox(ex)
        End Try
    End Sub

    Private Function ParseRtf(ByVal token As String) As String
        ' Backslashes are doubled first, so the backslashes added for braces are not doubled
        ' again; a\{b} becomes a\\\{b\}.
        Return token.Replace("\", "\\").Replace("{", "\{").Replace("}", "\}").Replace("?", "\?")
    End Function

    Private Function ParseRtfLines(ByVal token As String) As String
        ' Each line feed becomes \par followed by the line feed, so line breaks survive as RTF
        ' paragraph breaks.
        Return ParseRtf(token).Replace(vbLf, "\par" & vbLf)
    End Function

    ''' <summary>
    ''' Escapes text for RTF and wraps each {!name} placeholder in highlight codes: names in Fields
    ''' get \highlight8 \cf0, others \highlight6 \cf4, and \highlight0 plus currentColor restore the
    ''' colour afterwards. With X in Fields, a{!X}b gives a, then \highlight8 \cf0 \{!X\}\highlight0
    ''' \cf0, then b.
    ''' </summary>
    Private Function HighlightFields(ByVal text As String, Optional ByVal Fields As List(Of String) = Nothing, Optional ByVal currentColor As String = "\cf0 ") As String
        Dim result As New StringBuilder(String.Empty)
        Try
            Dim iStart As Integer = 0
            Dim iEnd As Integer = 0
            Dim iLastEnd As Integer = 0
            ' Without a field list the whole text is only escaped; an empty text gives an empty
            ' result.
            If Fields Is Nothing Then
                iEnd = text.Length - 1
                result.Append(String.Format("{0}", ParseRtf(text.Substring(iStart, iEnd - iStart + 1))))
                Return result.ToString
            End If

            iEnd = text.IndexOf("{!", iEnd)
            While (iEnd >= 0)
                iLastEnd = text.IndexOf("}", iEnd)
                If iLastEnd >= 0 Then
                    result.Append(String.Format("{0}", ParseRtf(text.Substring(iStart, iEnd - iStart))))
                    ' The length gives the characters between {! and }: for a{!X}b, iEnd 1 and
                    ' iLastEnd 4 give Substring(3, 1), which is X.
                    If Fields.Contains(text.Substring(iEnd + 2, iLastEnd - iEnd + 1 - 2 - 1)) Then
                        result.Append(String.Format("\highlight8 \cf0 {0}\highlight0 " & currentColor, ParseRtf(text.Substring(iEnd, iLastEnd - iEnd + 1))))
                    Else
                        result.Append(String.Format("\highlight6 \cf4 {0}\highlight0 " & currentColor, ParseRtf(text.Substring(iEnd, iLastEnd - iEnd + 1))))
                    End If
                    iStart = iLastEnd + 1
                Else
                    ' A {! with no closing brace: the rest of the text is added as plain escaped
                    ' text and iStart moves past the end, so the tail step below adds nothing.
                    iEnd = text.Length - 1
                    result.Append(String.Format("{0}", ParseRtf(text.Substring(iStart, iEnd - iStart + 1))))
                    iStart = iEnd + 1
                End If
                ' In the unclosed case iLastEnd is -1, and taking the maximum keeps the next
                ' search from starting over at the beginning; iEnd is then the last index, where
                ' {! cannot fit, so the loop ends.
                iLastEnd = Math.Max(iEnd, iLastEnd)

                iEnd = text.IndexOf("{!", iLastEnd)
            End While

            ' Den Rest anhängen!
            If iStart <= text.Length - 1 Then
                ' Adds the text after the last closing brace; for a{!X}b, iStart 5 is the last
                ' index, so b is added.
                iEnd = text.Length - 1
                result.Append(String.Format("{0}", ParseRtf(text.Substring(iStart, iEnd - iStart + 1))))
            End If

        Catch ex As Exception
            ' After an error, whatever was built so far is returned.
            ErrorMsgBox(ex)
        End Try

        Return result.ToString
    End Function

    ''' <summary>
    ''' Checks a reference such as ACT.Kontakt.Name: the first part must be one of the ACT prefixes,
    ''' the second a table name matching oRegion, and the rest must be in Fields; every other
    ''' combination returns False.
    ''' </summary>
    Private Function checkFieldName(ByVal fieldName As String, ByVal oRegion As ActGlobal.ActRegion, ByVal Fields As List(Of String)) As Boolean
        Try
            ' Zeilenumbrüche entfernen, da diese beim Pasten von Feldern in den Editor auftauchen können
            Dim searchChars As Char() = New Char() {"."c}
            fieldName = fieldName.Replace(vbCr, String.Empty)
            fieldName = fieldName.Replace(vbLf, String.Empty)
            ' Splits into at most three parts, so any further dots stay in the last one:
            ' ACT.Contact.A.B gives A.B.
            Dim s() As String = fieldName.Split(searchChars, 3)

            ' Greifen nur, wenn ein entsprechendes Thema gewählt wurde
            Select Case s(0).ToUpper
                Case "ACT", "ACT7", "ACT8", "ACT9", "ACT10", "ACT11"
                    ' With no dot, s(1) fails here; with one dot, s(2) fails when the region
                    ' matches; either error is reported by the Catch and False is returned.
                    Select Case s(1).ToUpper
                        Case "KONTAKTE", "KONTAKT", "CONTACTS", "CONTACT"
                            If (oRegion = ActGlobal.ActRegion.Contact) Then
                                ' The prefix and table name are compared in upper case, but
                                ' List.Contains compares the field name with case.
                                Return Fields.Contains(s(2))
                            End If
                        Case "GRUPPE", "GRUPPEN", "GROUP", "GROUPS"
                            If (oRegion = ActGlobal.ActRegion.Group) Then
                                Return Fields.Contains(s(2))
                            End If
                        Case "FIRMA", "FIRMEN", "COMPANY", "COMPANIES"
                            If (oRegion = ActGlobal.ActRegion.Company) Then
                                Return Fields.Contains(s(2))
                            End If
                        Case "VERKAUFSCHANCE", "VERKAUFSCHANCEN", "OPPORTUNITY", "OPPORTUNITIES"
                            If (oRegion = ActGlobal.ActRegion.Opportunity) Then
                                Return Fields.Contains(s(2))
                            End If
                    End Select
            End Select
        Catch ex As Exception
            ErrorMsgBox(ex)
        End Try

        Return False
    End Function

End Class
