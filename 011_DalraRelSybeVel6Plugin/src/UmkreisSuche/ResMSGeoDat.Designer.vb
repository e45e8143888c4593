Option Strict On
Option Explicit On

Imports System

Namespace UmkreisSuche
    
    '''<summary>
    '''  A strongly-typed resource class, for looking up localized strings, etc.
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "2.0.0.0"),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Friend Class ResMSGeoDat
        
        Private Shared resourceMan As Global.System.Resources.ResourceManager
        
        Private Shared resourceCulture As Global.System.Globalization.CultureInfo
        
        <Global.System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")>  _
        Friend Sub New()
            MyBase.New
        End Sub
        
        '''<summary>
        '''  Returns the cached ResourceManager instance used by this class.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Friend Shared ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("DalraRel.SybeVel6.Plugin.ResMSGeoDat", GetType(ResMSGeoDat).Assembly)
                    resourceMan = temp
                End If
                Return resourceMan
            End Get
        End Property
        
        '''<summary>
        '''  Overrides the current thread's CurrentUICulture property for all
        '''  resource lookups using this strongly typed resource class.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Friend Shared Property Culture() As Global.System.Globalization.CultureInfo
            Get
                Return resourceCulture
            End Get
            Set
                resourceCulture = value
            End Set
        End Property
        
        Friend Shared ReadOnly Property constClassNameACEOLEDB12() As String
            Get
                Return ResourceManager.GetString("constClassNameACEOLEDB12", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property constClassNameACEOLEDB16() As String
            Get
                Return ResourceManager.GetString("constClassNameACEOLEDB16", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ConstCommonFilesSubFolderName() As String
            Get
                Return ResourceManager.GetString("ConstCommonFilesSubFolderName", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ConstDatabaseNameMSGeoDat() As String
            Get
                Return ResourceManager.GetString("ConstDatabaseNameMSGeoDat", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ConstFieldNameCOUNTRY() As String
            Get
                Return ResourceManager.GetString("ConstFieldNameCOUNTRY", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ConstFieldNameCOUNTRYCODE() As String
            Get
                Return ResourceManager.GetString("ConstFieldNameCOUNTRYCODE", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ConstFieldNameCULTURE() As String
            Get
                Return ResourceManager.GetString("ConstFieldNameCULTURE", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ConstFieldNameLATITUDE() As String
            Get
                Return ResourceManager.GetString("ConstFieldNameLATITUDE", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ConstFieldNameLONGITUDE() As String
            Get
                Return ResourceManager.GetString("ConstFieldNameLONGITUDE", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ConstFieldNameZIP() As String
            Get
                Return ResourceManager.GetString("ConstFieldNameZIP", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ConstMaskConnectionStringAccess() As String
            Get
                Return ResourceManager.GetString("ConstMaskConnectionStringAccess", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ConstMaskConnectionStringAccessACE() As String
            Get
                Return ResourceManager.GetString("ConstMaskConnectionStringAccessACE", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ConstMaskDatabaseNameAccess() As String
            Get
                Return ResourceManager.GetString("ConstMaskDatabaseNameAccess", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ConstMaskSQLQueryGetCoordinates() As String
            Get
                Return ResourceManager.GetString("ConstMaskSQLQueryGetCoordinates", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ConstMaskSQLQueryGetCountryList() As String
            Get
                Return ResourceManager.GetString("ConstMaskSQLQueryGetCountryList", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ConstMaskSQLQueryGetZIPCountryList() As String
            Get
                Return ResourceManager.GetString("ConstMaskSQLQueryGetZIPCountryList", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ConstTableNameTBL_COUNTRY() As String
            Get
                Return ResourceManager.GetString("ConstTableNameTBL_COUNTRY", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ConstTableNameTBL_ZIPGEOCODE() As String
            Get
                Return ResourceManager.GetString("ConstTableNameTBL_ZIPGEOCODE", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ErrConnectionClosed() As String
            Get
                Return ResourceManager.GetString("ErrConnectionClosed", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ErrCouldNotFindFile() As String
            Get
                Return ResourceManager.GetString("ErrCouldNotFindFile", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ErrMissingCommand() As String
            Get
                Return ResourceManager.GetString("ErrMissingCommand", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ErrMissingConnection() As String
            Get
                Return ResourceManager.GetString("ErrMissingConnection", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ErrMissingCountry() As String
            Get
                Return ResourceManager.GetString("ErrMissingCountry", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ErrMissingDataReaderAfterExecutingQuery() As String
            Get
                Return ResourceManager.GetString("ErrMissingDataReaderAfterExecutingQuery", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ErrMissingSQLQuery() As String
            Get
                Return ResourceManager.GetString("ErrMissingSQLQuery", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ErrMissingZIP() As String
            Get
                Return ResourceManager.GetString("ErrMissingZIP", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ErrNoCoordinatesFoundForZIPAndCountryCode() As String
            Get
                Return ResourceManager.GetString("ErrNoCoordinatesFoundForZIPAndCountryCode", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ErrNoCountryCodeFoundForCountry() As String
            Get
                Return ResourceManager.GetString("ErrNoCountryCodeFoundForCountry", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ErrNoZIPAndCountryFoundInArea() As String
            Get
                Return ResourceManager.GetString("ErrNoZIPAndCountryFoundInArea", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ErrUnableToConnectWithAccessDatabaseXBecauseNoACEOLEDBProviderInstalled() As String
            Get
                Return ResourceManager.GetString("ErrUnableToConnectWithAccessDatabaseXBecauseNoACEOLEDBProviderInstalled", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ErrWhileConnectingToAccessDatabase() As String
            Get
                Return ResourceManager.GetString("ErrWhileConnectingToAccessDatabase", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ErrWhileConnectiongToSQLDatabase() As String
            Get
                Return ResourceManager.GetString("ErrWhileConnectiongToSQLDatabase", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ErrWhileExecutingQuery() As String
            Get
                Return ResourceManager.GetString("ErrWhileExecutingQuery", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ErrWhileReadingDataRecordCountIs() As String
            Get
                Return ResourceManager.GetString("ErrWhileReadingDataRecordCountIs", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property MsgYouMayInstallMSGeoDat() As String
            Get
                Return ResourceManager.GetString("MsgYouMayInstallMSGeoDat", resourceCulture)
            End Get
        End Property
    End Class
End Namespace
