' Shared helpers for filtering string arrays, parsing numbers and formatting numbers as text. Each
' one catches its own exceptions, shows them in a message box and returns a fallback value instead
' of throwing. formatNumber builds its format string from Nullen; the other helpers stand alone.
Imports Act.Framework.Base.ErrorManagement
Imports Act.Framework.Base.Shortcuts

Imports System.Runtime.InteropServices
Imports System.Windows.Forms

Imports Microsoft.Win32

Imports MSReg4Lib
Imports Act.UI.Activities.Views
Imports System.Data.OleDb

Public Class MSGlobal

    ''' <summary>
    ''' Entries equal to item are dropped and the rest are packed to the front of a clone, which is
    ''' then trimmed. For example, {"a","b","a"} with item "a" gives {"b"}. When item is Nothing,
    ''' the Nothing entries are dropped instead.
    ''' </summary>
    Public Shared Function removeItem(ByVal array() As String, ByVal item As String) As String()
        Try
            If array Is Nothing Then Return Nothing
            Dim sNewArray() As String = Nothing

            Dim i As Int32
            If item IsNot Nothing Then
                sNewArray = array.Clone
                Dim iCount As Int32 = 0
                For i = 0 To array.Length - 1
                    ' String.CompareTo against Nothing returns a positive value, so Nothing
                    ' entries survive when a non-null item is given.
                    If item.CompareTo(array(i)) <> 0 Then
                        sNewArray(iCount) = array(i)
                        iCount += 1
                    End If
                Next
                ' If nothing survives, including for an empty input array, the result is Nothing
                ' rather than an empty array.
                If iCount <> 0 Then
                    ReDim Preserve sNewArray(iCount - 1)
                Else
                    sNewArray = Nothing
                End If
            Else
                sNewArray = array.Clone
                Dim iCount As Int32 = 0
                For i = 0 To array.Length - 1
                    If array(i) IsNot Nothing Then
                        sNewArray(iCount) = array(i)
                        iCount += 1
                    End If
                Next
                If iCount <> 0 Then
                    ReDim Preserve sNewArray(iCount - 1)
                Else
                    sNewArray = Nothing
                End If
            End If
            Return sNewArray
        Catch ex As Exception
            MsgBox("Fehler in MSGlobal.removeItem()" & vbCrLf & vbCrLf & ex.ToString)
            ' On any failure the caller gets its own input array back, unfiltered.
            Return array
        End Try
    End Function

    Public Shared Function getNumber(ByVal sNumber As String) As Integer
        Try
            ' CInt rounds to even, so "2.5" gives 2. A numeric text beyond the Int32 range, such
            ' as "3000000000", throws, and the catch turns that into 0.
            If IsNumeric(sNumber) Then Return CInt(sNumber)
            Return 0
        Catch ex As Exception
            MsgBox("Fehler in MSGlobal.getNumber()" & vbCrLf & vbCrLf & ex.ToString)
            Return 0
        End Try
    End Function

    Public Shared Function Nullen(ByVal lStellen As Integer) As String
        Try
            Dim sString As String = String.Empty
            ' A zero or negative count skips the loop and yields an empty string.
            For i As Int32 = 1 To lStellen
                sString = sString & "0"
            Next
            Return sString
        Catch ex As Exception
            MsgBox("Fehler in MSGlobal.Nullen()" & vbCrLf & vbCrLf & ex.ToString)
            Return String.Empty
        End Try
    End Function

    Public Shared Function formatNumber(ByVal number As Int32, ByVal length As Int32) As String
        ' The zero string acts as a custom numeric format that pads without truncating.
        ' formatNumber(42, 5) gives "00042", and formatNumber(123456, 3) gives "123456".
        Return number.ToString(MSGlobal.Nullen(length))
    End Function

    Public Shared Function singularPlural(ByVal Number As Integer, ByVal sSingular As String, ByVal sPlural As String) As String
        Try
            ' Only exactly 1 takes the singular form; 0 and negative numbers read as plural, e.g.
            ' "0 Einträge".
            If Number = 1 Then Return Number.ToString & " " & sSingular Else Return Number.ToString & " " & sPlural
        Catch ex As Exception
            MsgBox("Fehler bei der Function singularPlural!" & vbCrLf & vbCrLf & ex.Message)
            Return String.Empty
        End Try
    End Function

End Class
