''' <summary>
''' Declares an empty material class, so its instances hold no data and have no behaviour.
''' </summary>
Public Class c3D_Material_Custom

End Class
