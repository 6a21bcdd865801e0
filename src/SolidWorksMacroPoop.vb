' Takes the first selected feature as a sensor, updates it and prints its value in inches. If the
' sensor's data is dimension data, it changes that dimension, force-rebuilds the model, updates
' the sensor and prints the value again.
Imports SwConst
Imports SwPublished
Imports System.Collections
Imports System.Diagnostics

Friend Class SolidWorksMacroPoop

    ' The host that runs the macro assigns the application before it calls main.
    Public swApp As SldWorks.SldWorks

    Public Sub main()

        Dim swModel As SldWorks.ModelDoc2
        Dim swSelMgr As SldWorks.SelectionMgr
        Dim swPart As SldWorks.PartDoc
        Dim swFeat As SldWorks.Feature
        Dim swSensor As SldWorks.Sensor
        Dim Value As Double
        Dim swSenDispDimFD As SldWorks.DimensionSensorData
        Dim swDispDim As SldWorks.DisplayDimension
        Dim swDim As SldWorks.Dimension
        Dim namedPoints As Collections.Hashtable
        Dim retval As Integer

        Dim retbool As Boolean
        swModel = swApp.ActiveDoc
        swSelMgr = swModel.SelectionManager
        swPart = swModel
        namedPoints = New Collections.Hashtable

        ' Index 1 with mark -1 picks the first selected item whatever its mark, so a sensor
        ' feature must be selected when main runs.
        swFeat = swSelMgr.GetSelectedObject6(1, -1)

        swSensor = swFeat.GetSpecificFeature2
        Debug.Print("Sensor name = " & swFeat.Name)
        ' Update the sensor
        retbool = swSensor.UpdateSensor
        If TypeOf swSensor.GetSensorFeatureData Is SldWorks.DimensionSensorData Then
            swSenDispDimFD = swSensor.GetSensorFeatureData
            Value = swSenDispDimFD.SensorValue
            ' Multiplying by 39.37 converts metres to inches, so a value of 0.1 prints as 3.937.
            Debug.Print("Sensor value: " & Str(Value * 39.37) & " inches")
            swDispDim = swSenDispDimFD.GetDisplayDimension
            swDim = swDispDim.GetDimension2(1)
            retval = swDim.SetValue3(3.5, 0, "Configuration")
            ' The second update and the rebuild come after SetValue3 so that the SensorValue read
            ' below reflects the new dimension.
            retbool = swSensor.UpdateSensor
            swModel.ForceRebuild3(True)
            Value = swSenDispDimFD.SensorValue
            Debug.Print("New sensor value: " & Str(Value * 39.37) & " inches")
        End If
        Return
    End Sub
End Class
