' Connects a part document's events to the add-in's shared document handling; Init must run before
' any event arrives, and the part's destroy notice detaches the handlers.
Imports SldWorks
Imports SwConst

Public Class PartEventHandler
    Inherits DocumentEventHandler

    Private WithEvents iPart As SldWorks.PartDoc

    Public Overrides Function Init(ByVal sw As SldWorks.SldWorks, ByVal addin As SwAddin, ByVal model As SldWorks.ModelDoc2) As Boolean
        userAddin = addin
        iPart = model
        iDocument = iPart
        iSwApp = sw
    End Function

    Public Function PartDoc_DestroyNotify() As Integer Handles iPart.DestroyNotify
        DetachEventHandlers()
    End Function

    Public Function PartDoc_NewSelectionNotify() As Integer Handles iPart.NewSelectionNotify

    End Function

End Class
