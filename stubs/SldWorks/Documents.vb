' Stand-in for the CAD system's documents, not a CAD system. A document is read from a small XML
' model file of the stand-in's own (see models/): its type and title, equations, dimension sensors
' with their values, a cut-list folder, material name and database, volume and area, colour, and
' components that name other model files. Saving "as STL" writes a plain ASCII STL whose solid
' line carries the title and the current equations.
Imports System.Xml

Namespace SldWorks

    Public Class ModelDoc2
        Friend Title As String
        Friend PathName As String
        Friend DocType As Integer
        Friend Equations As New EquationMgr
        Friend Features As New List(Of Feature)
        Friend Components As New List(Of Component2)
        Friend MaterialName As String = ""
        Friend MaterialDatabase As String = ""
        Friend Volume, Area As Double
        Friend Color As Double() = {0.4, 0.4, 0.4}
        Private ReadOnly selection As New SelectionMgr(Me)
        Private ReadOnly storages As New Dictionary(Of String, IO.MemoryStream)

        Friend Shared Function Load(ByVal FileName As String) As ModelDoc2
            Dim xml As New XmlDocument
            xml.Load(FileName)
            Dim root As XmlElement = xml.DocumentElement
            Dim doc As ModelDoc2
            If root.GetAttribute("type") = "assembly" Then doc = New AssemblyDoc Else doc = New PartDoc
            doc.PathName = FileName
            doc.Title = If(root.GetAttribute("title") <> "", root.GetAttribute("title"), IO.Path.GetFileName(FileName))
            For Each node As XmlElement In root.ChildNodes.OfType(Of XmlElement)()
                Select Case node.Name
                    Case "equation"
                        doc.Equations.Items.Add(node.InnerText)
                    Case "sensor"
                        doc.Features.Add(New Feature(doc, node.GetAttribute("name"), "Sensor", New Sensor(New DimensionSensorData(Number(node, "value")))))
                    Case "cutlist"
                        doc.Features.Add(New Feature(doc, node.GetAttribute("name"), "CutListFolder", Nothing))
                    Case "material"
                        doc.MaterialName = node.GetAttribute("name")
                        doc.MaterialDatabase = node.GetAttribute("database")
                    Case "mass"
                        doc.Volume = Number(node, "volume")
                        doc.Area = Number(node, "area")
                    Case "color"
                        doc.Color = {Number(node, "r"), Number(node, "g"), Number(node, "b")}
                    Case "component"
                        Dim file As String = IO.Path.Combine(IO.Path.GetDirectoryName(FileName), node.GetAttribute("file"))
                        doc.Components.Add(New Component2(node.GetAttribute("name"), Load(file)))
                End Select
            Next
            Return doc
        End Function

        Private Shared Function Number(ByVal node As XmlElement, ByVal name As String) As Double
            Return Double.Parse(node.GetAttribute(name), Globalization.CultureInfo.InvariantCulture)
        End Function

        ''' <summary>The document type: 1 part, 2 assembly.</summary>
        Public Shadows Function [GetType]() As Integer
            Return DocType
        End Function

        Public Function GetTitle() As String
            Return Title
        End Function

        Public Function GetPathName() As String
            Return PathName
        End Function

        Public Function GetEquationMgr() As EquationMgr
            Return Equations
        End Function

        Public ReadOnly Property FeatureManager As FeatureManager
            Get
                Return New FeatureManager(Me)
            End Get
        End Property

        Public Function FirstFeature() As Feature
            Return If(Features.Count > 0, Features(0), Nothing)
        End Function

        Public ReadOnly Property SelectionManager As SelectionMgr
            Get
                Return selection
            End Get
        End Property

        Public ReadOnly Property ConfigurationManager As ConfigurationManager
            Get
                Return New ConfigurationManager(Me)
            End Get
        End Property

        ''' <summary>Centre of mass (not computed here, so 0), then volume and surface area.</summary>
        Public Function GetMassProperties2(ByVal Options As Integer) As Object
            ' Only these five values come back, and Options is ignored; in SolidWorks the array
            ' goes on with the mass and the moments of inertia.
            Return New Double() {0, 0, 0, Volume, Area}
        End Function

        ''' <summary>The colour as red, green and blue fractions.</summary>
        Public ReadOnly Property MaterialPropertyValues As Double()
            Get
                ' Only the three colour fractions, unlike SolidWorks, whose MaterialPropertyValues
                ' also carries the lighting values (ambient, diffuse, specular and so on).
                Return Color
            End Get
        End Property

        Public Function ForceRebuild3(ByVal TopOnly As Boolean) As Boolean
            ' Nothing is rebuilt and True always comes back, unlike SolidWorks, which regenerates
            ' the model and reports a failed rebuild with False.
            Return True
        End Function

        ''' <summary>Writes a plain ASCII STL: the solid line carries the title and the equations.</summary>
        Public Function SaveAs(ByVal FileName As String) As Boolean
            ' The same facet-free text is written whatever the file's extension, unlike
            ' SolidWorks, which picks the export format from the extension and writes the real
            ' geometry.
            Dim solid As String = Title & " " & String.Join("; ", Equations.Items)
            IO.File.WriteAllText(FileName, "solid " & solid & vbLf & "endsolid " & Title & vbLf)
            Return True
        End Function

        Public Function IGet3rdPartyStorage(ByVal StreamName As String, ByVal IsStoring As Boolean) As Object
            If Not storages.ContainsKey(StreamName) Then storages(StreamName) = New IO.MemoryStream
            Return storages(StreamName)
        End Function

        Public Function IRelease3rdPartyStorage(ByVal StreamName As String) As Boolean
            Return storages.ContainsKey(StreamName)
        End Function

        Friend Overridable Sub Selected()
        End Sub
    End Class

    Public Class PartDoc
        Inherits ModelDoc2

        Public Event DestroyNotify()
        Public Event NewSelectionNotify()

        Public Sub New()
            DocType = 1
        End Sub

        ''' <summary>The material's name; its database comes back through Database.</summary>
        Public Function GetMaterialPropertyName2(ByVal ConfigName As String, ByRef Database As String) As String
            Database = MaterialDatabase
            Return MaterialName
        End Function

        Friend Sub Destroy()
            RaiseEvent DestroyNotify()
        End Sub

        Friend Overrides Sub Selected()
            RaiseEvent NewSelectionNotify()
        End Sub
    End Class

    Public Class AssemblyDoc
        Inherits ModelDoc2

        Public Sub New()
            DocType = 2
        End Sub

        Public Function GetComponents(ByVal TopLevelOnly As Boolean) As Object
            Dim found As New List(Of Object)(Components)
            If Not TopLevelOnly Then
                For Each child As Component2 In Components
                    If TypeOf child.Doc Is AssemblyDoc Then found.AddRange(CType(child.Doc, AssemblyDoc).GetComponents(False))
                Next
            End If
            Return found.ToArray()
        End Function
    End Class

    Public Class EquationMgr
        Friend Items As New List(Of String)

        Public Function GetCount() As Integer
            Return Items.Count
        End Function

        ''' <summary>One equation's text, such as "Width" = 40.</summary>
        Public Property Equation(ByVal Index As Integer) As String
            Get
                Return Items(Index)
            End Get
            Set(ByVal value As String)
                Items(Index) = value
            End Set
        End Property
    End Class

    Public Class FeatureManager
        Private ReadOnly doc As ModelDoc2

        Friend Sub New(ByVal owner As ModelDoc2)
            doc = owner
        End Sub

        Public Function GetFeatures(ByVal TopLevelOnly As Boolean) As Object
            Return doc.Features.ToArray()
        End Function
    End Class

    ''' <summary>A feature of the tree; the stand-in's features have no sub-features.</summary>
    Public Class Feature
        Private ReadOnly doc As ModelDoc2
        Private ReadOnly typeName As String
        Private ReadOnly specific As Object
        Public Name As String

        Friend Sub New(ByVal owner As ModelDoc2, ByVal featureName As String, ByVal featureType As String, ByVal specificFeature As Object)
            doc = owner
            Name = featureName
            typeName = featureType
            specific = specificFeature
        End Sub

        Public Function GetTypeName() As String
            Return typeName
        End Function

        Public Function GetSpecificFeature2() As Object
            Return specific
        End Function

        Public Function GetNextFeature() As Feature
            Dim i As Integer = doc.Features.IndexOf(Me)
            Return If(i + 1 < doc.Features.Count, doc.Features(i + 1), Nothing)
        End Function

        Public Function GetFirstSubFeature() As Feature
            Return Nothing
        End Function

        Public Function GetNextSubFeature() As Feature
            Return Nothing
        End Function

        Public Overrides Function ToString() As String
            Return Name & " [" & typeName & "]"
        End Function
    End Class

    ''' <summary>A sensor feature; what it measures is its feature data.</summary>
    Public Class Sensor
        Private ReadOnly data As Object

        Friend Sub New(ByVal featureData As Object)
            data = featureData
        End Sub

        Public Function UpdateSensor() As Boolean
            ' The sensor is not measured again and the stub only returns True, unlike SolidWorks,
            ' which re-evaluates the sensor's value.
            Return True
        End Function

        Public Function GetSensorFeatureData() As Object
            Return data
        End Function
    End Class

    ''' <summary>The feature data of a sensor that reads one dimension; its value is in metres.</summary>
    Public Class DimensionSensorData
        Private ReadOnly measured As Dimension

        Friend Sub New(ByVal value As Double)
            measured = New Dimension With {.Value = value}
        End Sub

        Public ReadOnly Property SensorValue As Double
            Get
                Return measured.Value
            End Get
        End Property

        Public Function GetDisplayDimension() As DisplayDimension
            Return New DisplayDimension(measured)
        End Function
    End Class

    Public Class DisplayDimension
        Private ReadOnly shown As Dimension

        Friend Sub New(ByVal dimension As Dimension)
            shown = dimension
        End Sub

        Public Function GetDimension2(ByVal Index As Integer) As Dimension
            Return shown
        End Function
    End Class

    Public Class Dimension
        Friend Value As Double

        Public Function SetValue3(ByVal NewValue As Double, ByVal WhichConfigurations As Integer, ByVal Config As Object) As Integer
            ' The configuration arguments are ignored and the single value changes everywhere,
            ' unlike SolidWorks, where WhichConfigurations chooses which configurations take it.
            Value = NewValue
            Return 0
        End Function
    End Class

    ''' <summary>What the user picked in the main window's feature list, first pick at index 1.</summary>
    Public Class SelectionMgr
        Private ReadOnly doc As ModelDoc2
        Private ReadOnly picked As New List(Of Object)

        Friend Sub New(ByVal owner As ModelDoc2)
            doc = owner
        End Sub

        Friend Sub SelectOnly(ByVal item As Object)
            picked.Clear()
            picked.Add(item)
            doc.Selected()
        End Sub

        Public Function GetSelectedObject6(ByVal Index As Integer, ByVal Mark As Integer) As Object
            Return If(Index >= 1 AndAlso Index <= picked.Count, picked(Index - 1), Nothing)
        End Function
    End Class

    Public Class ConfigurationManager
        Private ReadOnly doc As ModelDoc2

        Friend Sub New(ByVal owner As ModelDoc2)
            doc = owner
        End Sub

        Public ReadOnly Property ActiveConfiguration As Configuration
            Get
                Return New Configuration(doc)
            End Get
        End Property
    End Class

    Public Class Configuration
        Private ReadOnly doc As ModelDoc2

        Friend Sub New(ByVal owner As ModelDoc2)
            doc = owner
        End Sub

        Public Function GetRootComponent3(ByVal Resolve As Boolean) As Component2
            Return New Component2(doc.Title, doc)
        End Function
    End Class

    Public Class Component2
        Friend ReadOnly Doc As ModelDoc2
        Public ReadOnly Name2 As String
        ''' <summary>
        ''' A fixed name in this stub, unlike SolidWorks, which gives the configuration the
        ''' component actually references.
        ''' </summary>
        Public ReadOnly ReferencedConfiguration As String = "Default"

        Friend Sub New(ByVal name As String, ByVal model As ModelDoc2)
            Name2 = name
            Doc = model
        End Sub

        Public Function GetModelDoc2() As ModelDoc2
            Return Doc
        End Function

        Public Function GetChildren() As Object
            Return Doc.Components.ToArray()
        End Function

        Public Function FirstFeature() As Feature
            Return Doc.FirstFeature()
        End Function
    End Class

    ''' <summary>Only named by the add-in; it uses no member.</summary>
    Public Class RenderMaterial
    End Class

End Namespace
