''' <summary>
''' The class list of the Unique scheme: the Simple scheme's list, with its own description.
''' </summary>
Public Class UniqueClassification
    Inherits SimpleClassification

    Public Sub New()
        Me.Label2.Text = "Each checked class stays a habitat class of its own, keeping its name and value."
        Me.Name = "UniqueClassification"
    End Sub
End Class
