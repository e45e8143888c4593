Option Strict On
Option Explicit On


'''<summary>
'''  A strongly-typed resource class, for looking up localized strings, etc.
'''</summary>
<Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "4.0.0.0"), _
 Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
 Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute()> _
Friend Class CallSearchManagerRes

    Private Shared resourceMan As Global.System.Resources.ResourceManager

    Private Shared resourceCulture As Global.System.Globalization.CultureInfo

    <Global.System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")> _
    Friend Sub New()
        MyBase.New()
    End Sub

    '''<summary>
    '''  Returns the cached ResourceManager instance used by this class.
    '''</summary>
    <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
    Friend Shared ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
        Get
            If Object.ReferenceEquals(resourceMan, Nothing) Then
                Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("TipTap.CallSearchManagerRes", GetType(CallSearchManagerRes).Assembly)
                resourceMan = temp
            End If
            Return resourceMan
        End Get
    End Property

    '''<summary>
    '''  Overrides the current thread's CurrentUICulture property for all
    '''  resource lookups using this strongly typed resource class.
    '''</summary>
    <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
    Friend Shared Property Culture() As Global.System.Globalization.CultureInfo
        Get
            Return resourceCulture
        End Get
        Set(ByVal value As Global.System.Globalization.CultureInfo)
            resourceCulture = value
        End Set
    End Property

    '''<summary>
    '''  Looks up a localized string similar to BadEnumerationValueInField: {0} - {1}.
    '''</summary>
    Friend Shared ReadOnly Property BadEnumerationValueInField() As String
        Get
            Return ResourceManager.GetString("BadEnumerationValueInField", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Entry in cache could not be found..
    '''</summary>
    Friend Shared ReadOnly Property CantGetACTData() As String
        Get
            Return ResourceManager.GetString("CantGetACTData", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to MissingParameter.
    '''</summary>
    Friend Shared ReadOnly Property ErrorMissingValueForAParameter() As String
        Get
            Return ResourceManager.GetString("ErrorMissingValueForAParameter", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to The following error occured while trying to get the data for a row in the cache: {0}.
    '''</summary>
    Friend Shared ReadOnly Property ErrorWhileGettingACTData() As String
        Get
            Return ResourceManager.GetString("ErrorWhileGettingACTData", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to The following error occured while trying to set the search filter: {0}.
    '''</summary>
    Friend Shared ReadOnly Property ErrorWhileSettingFilterForSearchCache() As String
        Get
            Return ResourceManager.GetString("ErrorWhileSettingFilterForSearchCache", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Error while updating the data in the search cache. The update event was raised by ACT..
    '''</summary>
    Friend Shared ReadOnly Property ErrorWhileUpdatingACTDataInSearchCache() As String
        Get
            Return ResourceManager.GetString("ErrorWhileUpdatingACTDataInSearchCache", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Found {0} entries with number {1}.
    '''</summary>
    Friend Shared ReadOnly Property txtEntriesWithX() As String
        Get
            Return ResourceManager.GetString("txtEntriesWithX", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to No entries found .
    '''</summary>
    Friend Shared ReadOnly Property txtNoEntries() As String
        Get
            Return ResourceManager.GetString("txtNoEntries", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Numbers from {0}.
    '''</summary>
    Friend Shared ReadOnly Property txtNumbersFromEntityX() As String
        Get
            Return ResourceManager.GetString("txtNumbersFromEntityX", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Found {0} entries containing {1}..
    '''</summary>
    Friend Shared ReadOnly Property txtSimilarNumbersWithX() As String
        Get
            Return ResourceManager.GetString("txtSimilarNumbersWithX", resourceCulture)
        End Get
    End Property
End Class
