''' <summary>
''' Asks which kinds of computers of the clients being enabled get the antivirus installed
''' automatically. The OK and Cancel buttons close the dialog through their DialogResult.
''' </summary>
Public Class AutoInstallForm
End Class
