Namespace AutoNum
    ''' <summary>
    ''' Numbers the current record of a region: the number field gets prefix, the counter padded
    ''' with zeros to the set length, and suffix.
    ''' </summary>
    Public Class AutoNumClass
        Inherits ErrorHandling.BaseErrorMessage

        Private oActApp As Act.UI.ActApplication
        Private oActOpt As SybeVelManager

        Public Sub New(ByVal actApp As Act.UI.ActApplication, ByVal actOpt As SybeVelManager)
            MyBase.New()
            oActApp = actApp
            oActOpt = actOpt
        End Sub

        ''' <summary>
        ''' Writes the next number into the number field of the region's current record and returns
        ''' the counter for the next run (unchanged when nothing was written). A counter below 1
        ''' starts at 1. A field that already holds a value is only overwritten after a Yes.
        ''' </summary>
        Public Function runAutoNum(ByVal oActRegion As ActGlobal.ActRegion, ByVal sNumField As String, ByVal sPrefix As String, ByVal sSuffix As String,
                                   ByVal lNumLength As Integer, ByVal bShowLengthWarning As Boolean, ByVal lNextNumber As Integer,
                                   ByRef oLastActList As ActGlobal.ActList, ByVal sName As String, ByVal sDescription As String) As Integer
            ClearError()
            If lNextNumber < 1 Then lNextNumber = 1
            Dim oEntity As Act.Framework.MutableEntities.MutableEntity = Nothing
            Select Case oActRegion
                Case ActGlobal.ActRegion.Contact : oEntity = oActApp.ApplicationState.CurrentContact
                Case ActGlobal.ActRegion.Group : oEntity = oActApp.ApplicationState.CurrentGroup
                Case ActGlobal.ActRegion.Company : oEntity = oActApp.ApplicationState.CurrentCompany
                Case ActGlobal.ActRegion.Opportunity : oEntity = oActApp.ApplicationState.CurrentOpportunity
            End Select
            If oEntity Is Nothing Then
                MsgBox(String.Format(ResAutoNum.msgNoCurrentRecord, sName), MsgBoxStyle.Exclamation)
                Return lNextNumber
            End If
            Dim oField As New Fields.ActField(oActApp.ActFramework)
            oField.loadFieldByName(oActRegion, sNumField)
            If oField.Descriptor Is Nothing Then
                MsgBox(String.Format(ResAutoNum.msgUnknownField, sNumField, sName), MsgBoxStyle.Exclamation)
                Return lNextNumber
            End If
            Dim sValue As String = sPrefix & MSGlobal.formatNumber(lNextNumber, lNumLength) & sSuffix
            If bShowLengthWarning AndAlso oField.getLength() > 0 AndAlso sValue.Length > oField.getLength() Then
                MsgBox(String.Format(ResAutoNum.msgValueTooLong, sValue, oField.getLength()), MsgBoxStyle.Exclamation)
                Return lNextNumber
            End If
            Dim oOld As Object = oField.getValue(oEntity)
            If oOld IsNot Nothing AndAlso Not String.IsNullOrEmpty(oOld.ToString()) Then
                If MsgBox(String.Format(ResAutoNum.msgOverwriteValue, oOld, sValue), MsgBoxStyle.Question Or MsgBoxStyle.YesNo) <> MsgBoxResult.Yes Then Return lNextNumber
            End If
            oField.setValue(oEntity, sValue)
            oEntity.Update()
            oActApp.RefreshLoadedViews()
            Return lNextNumber + 1
        End Function
    End Class
End Namespace
