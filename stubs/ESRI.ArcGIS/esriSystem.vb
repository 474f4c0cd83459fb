' Stand-in for ArcObjects (ESRI.ArcGIS.esriSystem) written for this project.
Namespace ESRI.ArcGIS.esriSystem

    ''' <summary>
    ''' Only the enabled state is defined in this stub; the ArcObjects enumeration also has disabled
    ''' and unavailable states.
    ''' </summary>
    Public Enum esriExtensionState
        esriESEnabled = 1
    End Enum

    Public Enum esriUnits
        esriMeters = 9
        esriDecimalDegrees = 11
    End Enum

    Public Enum esriProgressAnimationTypes
        esriProgressSpiral = 0
    End Enum

    Public Interface IArray
        Sub Add(value As Object)
        ReadOnly Property Count As Integer
        ReadOnly Property Element(index As Integer) As Object
    End Interface

    Public Interface IExtension
    End Interface

    Public Interface IExtensionConfig
        Property State As esriExtensionState
    End Interface

    Public Interface IExtensionManager
        Function FindExtension(nameOrId As Object) As IExtension
    End Interface

    Public Interface IExtensionManagerAdmin
        Sub AddExtension(clsid As UID, initializationData As Object)
    End Interface

    Public Interface IName
    End Interface

    Public Interface IPropertySet
        Sub SetProperty(name As String, value As Object)
        Function GetProperty(name As String) As Object
    End Interface

    Public Interface IStepProgressor
        Property MinRange As Integer
        Property MaxRange As Integer
        Property StepValue As Integer
        Property Message As String
        Sub [Step]()
    End Interface

    ''' <summary>Cancel and Reset are called by the progress dialog that owns the tracker.</summary>
    Public Interface ITrackCancel
        Property CancelOnClick As Boolean
        Property CancelOnKeyPress As Boolean
        Function [Continue]() As Boolean
        Sub Cancel()
        Sub Reset()
    End Interface

    Public Interface IUID
        Property Value As Object
    End Interface

    Public Interface IUnitConverter
        Function ConvertUnits(value As Double, inUnits As esriUnits, outUnits As esriUnits) As Double
    End Interface

    Public Interface IVariantArray
        Sub Add(value As Object)
        Sub Insert(index As Integer, value As Object)
        ReadOnly Property Count As Integer
        ReadOnly Property Element(index As Integer) As Object
    End Interface

    Public Class UID
        Implements IUID
        Public Property Value As Object Implements IUID.Value
    End Class

    Public Class UIDClass
        Inherits UID
    End Class

    Public Class ArrayClass
        Implements IArray
        Private ReadOnly _items As New List(Of Object)
        Public Sub Add(value As Object) Implements IArray.Add
            _items.Add(value)
        End Sub
        Public ReadOnly Property Count As Integer Implements IArray.Count
            Get
                Return _items.Count
            End Get
        End Property
        Public ReadOnly Property Element(index As Integer) As Object Implements IArray.Element
            Get
                Return _items(index)
            End Get
        End Property
    End Class

    Public Class VarArray
        Implements IVariantArray
        Private ReadOnly _items As New List(Of Object)
        Public Sub Add(value As Object) Implements IVariantArray.Add
            _items.Add(value)
        End Sub
        Public Sub Insert(index As Integer, value As Object) Implements IVariantArray.Insert
            _items.Insert(index, value)
        End Sub
        Public ReadOnly Property Count As Integer Implements IVariantArray.Count
            Get
                Return _items.Count
            End Get
        End Property
        Public ReadOnly Property Element(index As Integer) As Object Implements IVariantArray.Element
            Get
                Return _items(index)
            End Get
        End Property
    End Class

    Public Class VarArrayClass
        Inherits VarArray
    End Class

    ''' <summary>Named values, names compared without case.</summary>
    Public Class PropertySet
        Implements IPropertySet
        Private ReadOnly _values As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)
        Public Sub SetProperty(name As String, value As Object) Implements IPropertySet.SetProperty
            _values(name) = value
        End Sub
        Public Function GetProperty(name As String) As Object Implements IPropertySet.GetProperty
            Dim v As Object = Nothing
            Return If(_values.TryGetValue(name, v), v, Nothing)
        End Function
    End Class

    ''' <summary>No ArcGIS extension is licensed here: every extension is refused (FindExtension gives Nothing).</summary>
    Public Class ExtensionManager
        Implements IExtensionManager, IExtensionManagerAdmin
        ''' <summary>
        ''' AddExtension ignores both arguments here and registers nothing, unlike ArcObjects, where
        ''' an added extension can afterwards be found through FindExtension.
        ''' </summary>
        Public Sub AddExtension(clsid As UID, initializationData As Object) Implements IExtensionManagerAdmin.AddExtension
        End Sub
        Public Function FindExtension(nameOrId As Object) As IExtension Implements IExtensionManager.FindExtension
            Return Nothing
        End Function
    End Class

    ''' <summary>Meters and decimal degrees; a decimal degree is taken on a sphere of the authalic radius 6371007.181 m.</summary>
    Public Class UnitConverterClass
        Implements IUnitConverter
        Public Function ConvertUnits(value As Double, inUnits As esriUnits, outUnits As esriUnits) As Double Implements IUnitConverter.ConvertUnits
            Return value * MetersPer(inUnits) / MetersPer(outUnits)
        End Function
        Private Shared Function MetersPer(u As esriUnits) As Double
            Select Case u
                Case esriUnits.esriMeters : Return 1.0
                Case esriUnits.esriDecimalDegrees : Return Math.PI * 6371007.181 / 180.0
                ' Only meters and decimal degrees convert here, and any other esriUnits value
                ' throws ArgumentException, whereas the ArcObjects converter also handles the
                ' other linear units.
                Case Else : Throw New ArgumentException("Unsupported unit " & u.ToString())
            End Select
        End Function
    End Class

End Namespace
