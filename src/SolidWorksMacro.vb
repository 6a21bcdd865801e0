' Takes the first selected feature as a sensor, refreshes it and prints its value in inches. When
' the sensor's data is dimension data, it sets that dimension, rebuilds the model, refreshes the
' sensor again and prints the new value.
Imports SwConst
Imports SwPublished
Imports System.Collections
Imports System.Diagnostics

Friend Class SolidWorksMacro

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

        ' Index 1 with mark -1 takes the first item in the current selection, whatever its mark,
        ' so a sensor feature must be selected before main runs.
        swFeat = swSelMgr.GetSelectedObject6(1, -1)

        swSensor = swFeat.GetSpecificFeature2
        Debug.Print("Sensor name = " & swFeat.Name)
        ' Update the sensor
        retbool = swSensor.UpdateSensor
        If TypeOf swSensor.GetSensorFeatureData Is SldWorks.DimensionSensorData Then
            swSenDispDimFD = swSensor.GetSensorFeatureData
            Value = swSenDispDimFD.SensorValue
            ' Multiplying by 39.37 turns the value, taken as metres, into inches, so 0.0254 prints
            ' as about 1.
            Debug.Print("Sensor value: " & Str(Value * 39.37) & " inches")
            swDispDim = swSenDispDimFD.GetDisplayDimension
            swDim = swDispDim.GetDimension2(1)
            retval = swDim.SetValue3(3.5, 0, "Configuration")
            ' The refresh and the rebuild must follow the change, or SensorValue below still holds
            ' the old reading.
            retbool = swSensor.UpdateSensor
            swModel.ForceRebuild3(True)
            Value = swSenDispDimFD.SensorValue
            Debug.Print("New sensor value: " & Str(Value * 39.37) & " inches")
        End If
        Return
    End Sub


End Class
