''' <summary>
''' Base of the handlers that follow one open document's events for the add-in.
''' </summary>
Public Class DocumentEventHandler

    Protected userAddin As SwAddin
    Protected iDocument As SldWorks.ModelDoc2
    Protected iSwApp As SldWorks.SldWorks

    Public Overridable Function Init(ByVal sw As SldWorks.SldWorks, ByVal addin As SwAddin, ByVal model As SldWorks.ModelDoc2) As Boolean
        userAddin = addin
        iDocument = model
        iSwApp = sw
        Return True
    End Function

    ''' <summary>
    ''' Drops this handler from the add-in's list of open documents.
    ''' </summary>
    Public Sub DetachEventHandlers()
        userAddin.openDocs.Remove(iDocument)
    End Sub

End Class
