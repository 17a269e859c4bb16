''' <summary>
''' The base class of the business objects: each object runs its SQL through its own
''' G_objService, which its SetService replaces once a connected SysServer is handed in.
''' </summary>
Public Class SysBaseCargo
    Protected G_objService As New SysServer
End Class
