''' <summary>
''' Checks the role of the host's current user against the role an item needs. The roles are
''' OldConfig.clRoles.enmRoles: Administrator (0) has the most rights, Browse (4) the fewest.
''' </summary>
Public Class RoleManager
    Inherits OldConfig.clRoles

    Private ReadOnly m_oActFramework As Act.Framework.ActFramework

    Public Sub New(ByVal oActFramework As Act.Framework.ActFramework)
        m_oActFramework = oActFramework
    End Sub

    ''' <summary>
    ''' True when the current user's role has at least the rights of the needed role. A user
    ''' whose role is not known counts as Browse.
    ''' </summary>
    Public Function checkRole(ByVal neededRole As Integer) As Boolean
        Dim userRole As enmRoles = enmRoles.Browse
        If m_oActFramework.CurrentUser IsNot Nothing AndAlso m_oActFramework.CurrentUser.Role IsNot Nothing Then
            If Not [Enum].TryParse(m_oActFramework.CurrentUser.Role.Name, True, userRole) Then userRole = enmRoles.Browse
        End If
        Return userRole <= neededRole
    End Function

    ''' <summary>
    ''' The role names in the order of enmRoles, so a list index is the role's number.
    ''' </summary>
    Public Function getRoleNameList() As String()
        Return [Enum].GetNames(GetType(enmRoles))
    End Function
End Class
