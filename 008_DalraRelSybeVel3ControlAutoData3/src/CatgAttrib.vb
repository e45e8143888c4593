Imports System.Windows.Forms
Imports Act.Shared.Collections
Imports System.ComponentModel
Imports System.Reflection
Imports System.Resources

' This file contains a list of classes that allow properties, 
' descriptions, and categories to be read from a resource file,
' allowing the program to be run unchanged on machines that use
' different languages.
'
' There are three classes in this file: 
' - GlobalizedPropertyAttribute - Indicates whether the Property should be
'                                 localized or not.
' - GlobalizedPropertyDescriptor - Allows the Property name and Description
'                                  to be read from a resource file.
' - LocCategoryAttribute - Locates the correct category name for a type to
'                          provide functionality for 
'                          GlobalizedPropertyDescriptor.
' 
' These are all necessary because they override the 
' PropertyDescriptor, Description, and Category attributes that are
' normally used to retrieve these values.
'
' For more info, see the walkthrough on using the PropertyGrid.

''' <summary>
''' Determines whether or not the Property should be localized or
''' not by setting the Localized property.
''' </summary>
<AttributeUsage(AttributeTargets.Property, AllowMultiple:=False)> _
Public Class GlobalizedPropertyAttribute
    Inherits System.Attribute

    Private _localized As Boolean = False
    ''' <summary>
    ''' An empty Description, Name or Table tells GlobalizedPropertyDescriptor to use its
    ''' default key or table.
    ''' </summary>
    Private resourceDescription As String = ""
    Private resourceName As String = ""
    Private resourceTable As String = ""

    Sub New(ByVal bLocalized As Boolean)
        _localized = bLocalized
    End Sub

    Property Localized() As Boolean
        Get
            Return _localized
        End Get
        Set(ByVal value As Boolean)
            _localized = value
        End Set
    End Property

    Property Description() As String
        Get
            Return resourceDescription
        End Get
        Set(ByVal value As String)
            resourceDescription = value
        End Set
    End Property

    Property Name() As String
        Get
            Return resourceName
        End Get
        Set(ByVal value As String)
            resourceName = value
        End Set
    End Property

    Property Table() As String
        Get
            Return resourceTable
        End Get
        Set(ByVal value As String)
            resourceTable = value
        End Set
    End Property
End Class

''' <summary>
''' Gets the name and description for a Property.
''' This enables the use of resources from a resource file
''' instead of hardcoded strings thus making the properties localizable.
''' By default, resources are retrieved from the table
''' [Namespace].locProperty of the component's assembly.
''' </summary>
Public Class GlobalizedPropertyDescriptor
    Inherits System.ComponentModel.PropertyDescriptor
    ''' <summary>
    ''' The descriptor is created on the first read of Description or DisplayName and then
    ''' reused. Both getters build the table from the same attribute, so they agree on it.
    ''' </summary>
    Private m_ResMan As System.Resources.ResourceManager
    Private basePropertyDescriptor As System.ComponentModel.PropertyDescriptor
    Private localizedDescription As String = ""
    Private localizedName As String = ""

    ''' <summary>
    ''' MyBase.New copies the name and attributes. Every value operation below is forwarded to
    ''' the wrapped descriptor.
    ''' </summary>
    Sub New(ByVal basePropertyDescriptor As System.ComponentModel.PropertyDescriptor)
        MyBase.New(basePropertyDescriptor)
        Me.basePropertyDescriptor = basePropertyDescriptor
    End Sub

    Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
        Return basePropertyDescriptor.CanResetValue(component)
    End Function

    Public Overrides Function GetValue(ByVal component As Object) As Object
        Return basePropertyDescriptor.GetValue(component)
    End Function

    Public Overrides Sub ResetValue(ByVal component As Object)
        basePropertyDescriptor.ResetValue(component)
    End Sub

    Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
        basePropertyDescriptor.SetValue(component, value)
    End Sub

    Overloads Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
        Return basePropertyDescriptor.ShouldSerializeValue(component)
    End Function


    Public Overrides ReadOnly Property ComponentType() As Type
        Get
            Return basePropertyDescriptor.ComponentType
        End Get
    End Property


    ''' <summary>
    ''' Returns the localized description of the property, or an empty
    ''' string if the property is not marked as localized.
    ''' </summary>
    Public Overrides ReadOnly Property Description() As String
        Get
            '*** Look for the boolean Localizable attribute ***
            Dim attr As System.Attribute
            Dim resourceDescription As String = ""
            Dim resourceTable As String = ""
            Dim localized As Boolean = False

            ' The match is on the exact type, so a subclass of GlobalizedPropertyAttribute is
            ' ignored. With AllowMultiple:=False there is at most one match.
            For Each attr In Me.basePropertyDescriptor.Attributes
                If (((attr.GetType.Equals(GetType(GlobalizedPropertyAttribute))))) Then
                    localized = CType(attr, GlobalizedPropertyAttribute).Localized
                    If (localized) Then
                        resourceDescription = CType(attr, GlobalizedPropertyAttribute).Description
                        resourceTable = CType(attr, GlobalizedPropertyAttribute).Table
                    End If
                End If
            Next

            '*** If the attribute is found, then build the return.
            Dim strTemp As String = Nothing

            If (localized) Then
                '*** Look in the Resource Strings table for the desription 
                '*** Prepare a key and a table name. The default table name is the Namespace
                '*** If the attribute is defined, it overrides the defaults
                If (resourceTable.Length = 0) Then
                    ' A component type in namespace "DalraRel.SybeVel3.Control.AutoData3"
                    ' gives the table "DalraRel.SybeVel3.Control.AutoData3.locProperty".
                    resourceTable = Me.basePropertyDescriptor.ComponentType.Namespace & ".locProperty"
                End If
                If resourceDescription.Length = 0 Then
                    ' The default key is the unlocalized display name plus "D", so property
                    ' "Source" is looked up as "SourceD".
                    resourceDescription = Me.basePropertyDescriptor.DisplayName & "D"
                End If
                If m_ResMan Is Nothing Then
                    m_ResMan = New System.Resources.ResourceManager(resourceTable, Me.basePropertyDescriptor.ComponentType.Assembly)
                End If
                Try
                    ' GetString returns Nothing for a missing key, which leaves the
                    ' description empty. It throws when the table's resources cannot be found,
                    ' and then the key is shown in a message box.
                    strTemp = m_ResMan.GetString(resourceDescription)
                Catch ex As Exception
                    MsgBox(resourceDescription)
                End Try
                Me.localizedDescription = IIf(strTemp Is Nothing, "", strTemp)
            Else
                Me.localizedDescription = ""
            End If
            Return Me.localizedDescription
        End Get
    End Property

    Public Overrides ReadOnly Property DisplayName() As String
        Get
            '*** Look for the boolean Localizable attribute ***
            Dim attr As System.Attribute
            Dim resourceName As String = ""
            Dim resourceTable As String = ""
            Dim localized As Boolean = False

            For Each attr In Me.basePropertyDescriptor.Attributes
                If (((attr.GetType.Equals(GetType(GlobalizedPropertyAttribute))))) Then
                    localized = CType(attr, GlobalizedPropertyAttribute).Localized
                    If (localized) Then
                        resourceName = CType(attr, GlobalizedPropertyAttribute).Name
                        resourceTable = CType(attr, GlobalizedPropertyAttribute).Table
                    End If
                End If
            Next

            '*** If the attribute is found, then build the return.
            Dim strTemp As String = Nothing
            If (localized) Then
                '*** Look in the Resource Strings table for the name 
                '*** Prepare a key and a table name. The default table name is the Namespace
                '*** If the attribute is defined, it overrides the defaults
                If (resourceTable.Length = 0) Then
                    resourceTable = Me.basePropertyDescriptor.ComponentType.Namespace & ".locProperty"
                End If
                If resourceName.Length = 0 Then
                    ' The default key is the unlocalized display name itself, the same name as
                    ' the property.
                    resourceName = Me.basePropertyDescriptor.DisplayName
                End If
                If m_ResMan Is Nothing Then
                    m_ResMan = New System.Resources.ResourceManager(resourceTable, Me.basePropertyDescriptor.ComponentType.Assembly)
                End If
                Try
                    strTemp = m_ResMan.GetString(resourceName)
                Catch ex As Exception
                End Try
                Me.localizedName = IIf(strTemp Is Nothing, Me.basePropertyDescriptor.DisplayName, strTemp)
            Else
                Me.localizedName = Me.basePropertyDescriptor.DisplayName
            End If
            Return Me.localizedName
        End Get
    End Property

    Public Overrides ReadOnly Property IsReadOnly() As Boolean
        Get
            Return Me.basePropertyDescriptor.IsReadOnly
        End Get
    End Property

    Public Overrides ReadOnly Property Name() As String
        Get
            Return Me.basePropertyDescriptor.Name
        End Get
    End Property

    Public Overrides ReadOnly Property PropertyType() As Type
        Get
            Return Me.basePropertyDescriptor.PropertyType
        End Get
    End Property
End Class

''' <summary>
''' *** LocCategoryAttribute *************************************
''' Looks up the Category in the Resource file to provide localization for
''' the Category attribute.
''' *** END LocCategoryAttribute ********************************
''' </summary>
Public Class LocCategoryAttribute
    Inherits System.ComponentModel.CategoryAttribute

    ''' <summary>
    ''' The enum member name becomes the category key. The key is also the text shown when no
    ''' resource is found.
    ''' </summary>
    Public Sub New(ByVal sCategoryKey As locCategories)
        MyBase.New(sCategoryKey.ToString)
    End Sub


    ''' <summary>
    ''' Reads from the same default table the descriptor uses, the namespace of this attribute
    ''' type plus ".locProperty". A missing key or a failed lookup shows the key itself.
    ''' </summary>
    Protected Overrides Overloads Function GetLocalizedString(ByVal strCatKey As String) As String
        Dim rs As New System.Resources.ResourceManager(Me.GetType().Namespace & ".locProperty", Me.GetType().Assembly)
        Dim strRet As String
        Try
            strRet = rs.GetString(strCatKey)
        Catch ex As System.Exception
        End Try
        Return IIf(Not (strRet Is Nothing), strRet, strCatKey)
    End Function

    Public Enum locCategories As Integer
        CatAutoDataEingabe
        CatAutoDataDarstellung
        CatAutoDataVerarbeitung
        CatAutoDataAusgabe
    End Enum
End Class
