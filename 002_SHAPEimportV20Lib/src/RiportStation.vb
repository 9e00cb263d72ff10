''' <summary>
''' Report of the objects a command could not process: one row each with the object, its layer and
''' its X, Y position.
''' </summary>
Public Class RiportStation
End Class
