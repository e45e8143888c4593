' Builds a rectangular search criterion over two record fields holding latitude and longitude, as
' a logical-AND filter. The properties name the two fields, pick the search mode and set a radius,
' and the constructor gives the fields default names and a radius of 1. Each ToCriterion overload
' reads RadiusMode and, for Box only, ANDs inclusive lower and upper bounds on both fields into
' one criterion; any other mode throws ActException. The parameterless overload widens the
' filter's own min/max values by the radius, while the other takes its bounds from a given centre
' point.
Imports Act.Shared.Filter
Imports Act.Shared.Preference
Imports Act.Shared.Criterion
Imports Act.Shared.Mapping.Cast

Namespace UmkreisSuche

    Public Class UmkreisFilter
        Inherits LogicalAndFilter

        Private _fieldLat As String
        Private _fieldLon As String
        ''' <summary>
        ''' The constructor does not set this, so a plain instance keeps the enum's default until a
        ''' caller or a subclass such as UmkreisFilterBoxed assigns it.
        ''' </summary>
        Private _umkreisMode As UmkreisModes
        Private _radius As Double

#Region " Properties "

        Public Property FieldLatitude() As String
            Get
                Return _fieldLat
            End Get
            Set(ByVal Value As String)
                _fieldLat = Value
            End Set
        End Property

        Public Property FieldLongitude() As String
            Get
                Return _fieldLon
            End Get
            Set(ByVal Value As String)
                _fieldLon = Value
            End Set
        End Property

        Public Property RadiusMode() As UmkreisModes
            Get
                Return _umkreisMode
            End Get
            Set(ByVal Value As UmkreisModes)
                _umkreisMode = Value
            End Set
        End Property

        Public Property RadiusKilometers() As Double
            Get
                Return _radius
            End Get
            Set(ByVal value As Double)
                _radius = value
            End Set
        End Property

#End Region

#Region " Konstruktor "

        Public Sub New()
            Me.FieldLatitude = UmkreisSuche.ResUmkreisSuche.keinFeldLand
            Me.FieldLongitude = UmkreisSuche.ResUmkreisSuche.keinFeldPLZ
            ' The radius defaults to 1, which the parameterless ToCriterion subtracts from each
            ' lower bound and adds to each upper bound.
            Me.RadiusKilometers = 1
        End Sub

#End Region

#Region " Shadows "

        Public Overloads Function ToCriterion() As Criterion
            Dim compLat, compLon, compOne, compTwo As Criterion

            Select Case Me.RadiusMode

                Case UmkreisModes.Box

                    ' The latitude range runs from the minimum minus the radius to the maximum
                    ' plus it: a minimum of 47.0 and a maximum of 48.0 with radius 1 give 46.0 to
                    ' 49.0, with both ends inclusive.
                    compOne = New CompareCriterion(Me.FieldLatitude, CType(BaseMath.Minus(Me.GetMinLatitude.Value, Me.RadiusKilometers), Mapping.Cast.MDouble), GreaterThanEqualTo.Instance)
                    compTwo = New CompareCriterion(Me.FieldLatitude, CType(BaseMath.Plus(Me.GetMaxLatitude.Value, Me.RadiusKilometers), Mapping.Cast.MDouble), LessThanEqualTo.Instance)
                    compLat = LogicalAndCriterion.CriteriaInstance(New Criterion() {compOne, compTwo})

                    compOne = New CompareCriterion(Me.FieldLongitude, CType(BaseMath.Minus(Me.GetMinLongitude.Value, Me.RadiusKilometers), Mapping.Cast.MDouble), GreaterThanEqualTo.Instance)
                    compTwo = New CompareCriterion(Me.FieldLongitude, CType(BaseMath.Plus(Me.GetMaxLongitude.Value, Me.RadiusKilometers), Mapping.Cast.MDouble), LessThanEqualTo.Instance)
                    compLon = LogicalAndCriterion.CriteriaInstance(New Criterion() {compOne, compTwo})

                    Return LogicalAndCriterion.CriteriaInstance(New Criterion() {compLat, compLon})

                Case Else

                    ' ResGen is initialized before its resource text is read for the exception
                    ' message.
                    Generic.ResGen.Init()
                    Throw New Act.Shared.ActException(Generic.ResGen.refErrorMabstractMissing)

            End Select
        End Function

        ''' <summary>
        ''' In this variant the bounds come from GetMinCoordinates and GetMaxCoordinates for the
        ''' given point, with First used as latitude and Second as longitude; RadiusKilometers is
        ''' not added to these bounds here.
        ''' </summary>
        Public Overloads Function ToCriterion(ByVal lat As Double, ByVal lon As Double) As Criterion
            Dim min As Pair
            Dim max As Pair

            min = Me.GetMinCoordinates(lat, lon)
            max = Me.GetMaxCoordinates(lat, lon)

            Select Case Me.RadiusMode

                Case UmkreisModes.Box

                    Dim latSearch As Criterion = New CompareCriterion(Me.FieldLatitude, CType(min.First, Mapping.Cast.MDouble), GreaterThanEqualTo.Instance)
                    latSearch = New LogicalAndCriterion(latSearch, New CompareCriterion(Me.FieldLatitude, CType(max.First, Mapping.Cast.MDouble), LessThanEqualTo.Instance))

                    Dim lonSearch As Criterion = New CompareCriterion(Me.FieldLongitude, CType(min.Second, Mapping.Cast.MDouble), GreaterThanEqualTo.Instance)
                    lonSearch = LogicalAndCriterion.CriteriaInstance(New Criterion() {lonSearch, New CompareCriterion(Me.FieldLongitude, CType(max.Second, Mapping.Cast.MDouble), LessThanEqualTo.Instance)})

                    Return LogicalAndCriterion.CriteriaInstance(New Criterion() {latSearch, lonSearch})

                ' As in the parameterless overload, every mode other than Box fails.
                Case Else

                    Generic.ResGen.Init()
                    Throw New Act.Shared.ActException(Generic.ResGen.refErrorMabstractMissing)

            End Select

        End Function

#End Region

    End Class

End Namespace
