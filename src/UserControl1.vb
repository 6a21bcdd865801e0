Imports SldWorks
Imports SwConst

''' <summary>
''' COM creates this control by its ProgId.
''' </summary>
<System.Runtime.InteropServices.ComVisibleAttribute(True)>
<System.Runtime.InteropServices.ProgId("Javelin.SWTaskPane_SwAddin")>
Public Class UserControl1

    Private swApp As SldWorks.SldWorks

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        MsgBox("Success")
    End Sub

    ''' <summary>
    ''' swApp stays Nothing until this is called.
    ''' </summary>
    Friend Sub getSwApp(ByRef swAppIn As SldWorks.SldWorks)
        swApp = swAppIn
    End Sub


    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub
End Class
