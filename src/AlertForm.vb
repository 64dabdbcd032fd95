''' <summary>
''' Alert window whose label and text box are filled and shown on progress code 99.
''' </summary>
Public Class AlertForm

End Class
