''' <summary>
''' A page of the habitat classification wizard. checkUserInputs validates the page before the wizard
''' moves on (False keeps it); tryForward runs each time the page is entered going forward.
''' </summary>
Public Interface WizardPage
    Function checkUserInputs() As Boolean
    Sub tryForward()
End Interface
