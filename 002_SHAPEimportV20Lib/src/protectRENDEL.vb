''' <summary>
''' The order dialog: shows the request code (Label1, and TextBox9 to copy it from) that the user
''' sends in to order a licence. The close button ends the dialog.
''' </summary>
Public Class protectRENDEL
End Class
