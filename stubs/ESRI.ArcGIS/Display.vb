' Stand-in for ArcObjects (ESRI.ArcGIS.Display) written for this project.
Imports ESRI.ArcGIS.esriSystem

Namespace ESRI.ArcGIS.Display

    Public Interface IColor
    End Interface

    Public Interface IRgbColor
        Inherits IColor
        Property Red As Integer
        Property Green As Integer
        Property Blue As Integer
    End Interface

    Public Class RgbColor
        Implements IRgbColor
        Public Property Red As Integer Implements IRgbColor.Red
        Public Property Green As Integer Implements IRgbColor.Green
        Public Property Blue As Integer Implements IRgbColor.Blue
    End Class

    Public Class RgbColorClass
        Inherits RgbColor
    End Class

    ''' <summary>Continue is True until Cancel is called (by the progress dialog's Cancel button or key press).</summary>
    Public Class CancelTrackerClass
        Implements ITrackCancel
        Private _canceled As Boolean
        Public Property CancelOnClick As Boolean Implements ITrackCancel.CancelOnClick
        Public Property CancelOnKeyPress As Boolean Implements ITrackCancel.CancelOnKeyPress
        ''' <summary>
        ''' This only reports the flag set by Cancel and does not process pending window messages,
        ''' unlike the ArcObjects tracker.
        ''' </summary>
        Public Function [Continue]() As Boolean Implements ITrackCancel.Continue
            Return Not _canceled
        End Function
        Public Sub Cancel() Implements ITrackCancel.Cancel
            _canceled = True
        End Sub
        Public Sub Reset() Implements ITrackCancel.Reset
            _canceled = False
        End Sub
    End Class

End Namespace
