''' <summary>
''' Answers the AppDomain's AssemblyResolve for assemblies the runtime cannot find: the first
''' "&lt;short name&gt;.dll" found in the added folders, in the order they were added, is loaded.
''' </summary>
Public Class AssemblyResolver

    Private ReadOnly m_aFolders As New Generic.List(Of String)

    ''' <summary>
    ''' Assigning the WithEvents field attaches the AssemblyResolve handler when the instance is created.
    ''' </summary>
    Private WithEvents m_MainDomain As AppDomain = AppDomain.CurrentDomain

    ''' <summary>
    ''' Folders are kept whether they exist or not; an empty name or a repeat is ignored.
    ''' </summary>
    Public Sub AddFolder(ByVal sFolderName As String)
        If Not String.IsNullOrEmpty(sFolderName) AndAlso Not m_aFolders.Contains(sFolderName) Then m_aFolders.Add(sFolderName)
    End Sub

    Private Function m_MainDomain_AssemblyResolve(ByVal sender As Object, ByVal args As System.ResolveEventArgs) As System.Reflection.Assembly Handles m_MainDomain.AssemblyResolve
        Dim sAssemblyShortName As String = args.Name.Split(New Char() {","c})(0)
        For Each sFolderName As String In m_aFolders
            Dim sAssemblyFileName As String = System.IO.Path.Combine(sFolderName, sAssemblyShortName & ".dll")
            If System.IO.File.Exists(sAssemblyFileName) Then Return System.Reflection.Assembly.LoadFile(sAssemblyFileName)
        Next
        Return Nothing
    End Function

End Class
