''' <summary>
''' Covers the Project Info page and the design-variable stepping behind configuration publishing.
''' The first two tests open a sample assembly or part, compare the page captions with counts taken
''' from the model, and check that values saved from the page show up on later pages. The third
''' builds design variables directly on an equation manager and walks one through its range, reading
''' each equation it writes back.
''' </summary>
Public Class ProjectTests

    <Fact>
    Public Sub ProjectInfoShowsTheAssemblyAndSaveChangesReachesPublish()
        Using world As New Harness(False, "Frame.xml")
            world.Sw.RunMenuItem("Project Info@telveTro")
            Dim page As SldWorks.PropertyManagerPage2 = world.Sw.ActivePage
            Dim captions As String() = page.Captions()
            Assert.Contains("Frame", captions)
            Assert.Contains("Total Assemblies: 2", captions)
            Assert.Contains("Total Parts: 5", captions)
            Assert.Contains("Avg Parts / Assembly: 2", captions)
            Assert.Contains("Total Configurable Variables: 2", captions)
            ' Control ids on the page must be unique; comparing with the distinct list fails on
            ' any duplicate.
            Assert.Equal(page.Ids().Distinct(), page.Ids())
            Dim frame As c3D_Assembly = world.Addin.wwproject.RootAssembly
            ' Both counting calls with False return 10, while loading the root's variables from
            ' the model gives the 2 shown in the caption.
            Assert.Equal(10, world.Addin.wwproject.QtyVariables(False))
            Assert.Equal(10, frame.QtyDesignVariables(False))
            Assert.Equal(2, frame.LoadDesignVariablesFromModelDoc().Length)

            ' Controls 4 and 6 take the title and description and 7 and 8 are checkboxes; button
            ' 99 saves, then Close(True) closes the page as accepted.
            CType(page.Control(4), SldWorks.PropertyManagerPageTextbox).Text = "Garden frame"
            CType(page.Control(6), SldWorks.PropertyManagerPageTextbox).Text = "frame for a raised bed"
            CType(page.Control(7), SldWorks.PropertyManagerPageCheckbox).Checked = False
            CType(page.Control(8), SldWorks.PropertyManagerPageCheckbox).Checked = True
            page.PressButton(99)
            page.Close(True)

            ' The saved values persist: the units, the title when the page is reopened, and title
            ' and description on the publishing summary.
            Assert.Equal("mm", world.Addin.wwproject.ProjectUnits)
            world.Sw.RunMenuItem("Project Info@telveTro")
            Assert.Equal("Garden frame", CType(world.Sw.ActivePage.Control(4), SldWorks.PropertyManagerPageTextbox).Text)
            world.Sw.RunMenuItem("Publish Model@telveTro")
            Assert.Equal({"Publishing Summary", "Garden frame", "frame for a raised bed", "Publish Model"}, world.Sw.ActivePage.Captions())
        End Using
    End Sub

    <Fact>
    Public Sub ProjectInfoOnAPartCountsItsVariables()
        Using world As New Harness(False, "Bracket.xml")
            world.Sw.RunMenuItem("Project Info@telveTro")
            Dim captions As String() = world.Sw.ActivePage.Captions()
            Assert.Contains("Bracket.SLDPRT", captions)
            Assert.Contains("Total Parts: 1", captions)
            Assert.Contains("Total Configurable Variables: 2", captions)
            Dim part As c3D_Part = world.Addin.wwproject.RootPart
            Assert.Equal(2, part.LoadDesignVariablesFromModelDoc().Length)
            ' The part's single custom property holds the value 0.12.
            Assert.Equal("0.12", part.PartProperties.Single().Value)

            ' The library is renamed with capitals, and the lookup by the new name still finds
            ' ABS, so the database name follows the file name.
            IO.File.Move(world.Folder & "/materials/custom materials.sldmat", world.Folder & "/materials/Custom Materials.sldmat")
            Dim databases As New c3D_MaterialsDatabaseCollection
            databases.LoadFromSW(world.Addin)
            Assert.Equal("ABS", databases.ReturnByName("ABS", "Custom Materials").Name)
        End Using
    End Sub

    <Fact>
    Public Sub DesignVariableReadsStepsAndWritesBackItsEquation()
        Using world As New Harness(False)
            Dim equations As SldWorks.EquationMgr = world.Sw.OpenDoc(Harness.Samples & "/models/Frame.xml").GetEquationMgr()
            ' Variables are built straight from equation text: the first from the model's own
            ' equation, the second from a literal in feet, read as 3.
            Dim width As New c3D_DesignVariable(New c3D_Project, equations, 0)
            width.BuildPropertyFromEquationString(equations.Equation(0), 0)
            Assert.Equal("40", width.CurValue)
            Dim feet As New c3D_DesignVariable(New c3D_Project, equations, 1)
            feet.BuildPropertyFromEquationString("""Height"" = 3'", 1)
            Assert.Equal("3", feet.CurValue)

            ' Range 10 to 20 with step 2.5 gives 5 steps (10, 12.5, 15, 17.5, 20); with step 4 it
            ' gives 3 (10, 14, 18), since 22 passes the maximum.
            width.ValueDefault = width.CurValue
            width.ValueMin = "10"
            width.ValueMax = "20"
            width.StepSize = "2.5"
            Assert.Equal("5", width.QtySteps)
            width.StepSize = "4"
            Assert.Equal("3", width.QtySteps)
            ' With the maximum below the minimum, setting to the minimum already counts as the end
            ' of the list.
            width.ValueMax = "5"
            width.SetPropertyToMin()
            Assert.True(width.EndOfList)
            width.ValueMax = "20"
            width.StepSize = "2.5"
            width.SetPropertyToMin()
            ' The list starts with the equation written by SetPropertyToMin; each GotoNext writes
            ' the next step into equation 0 until EndOfList.
            Dim seen As New List(Of String) From {equations.Equation(0)}
            Do Until width.EndOfList
                width.GotoNext()
                seen.Add(equations.Equation(0))
            Loop
            Assert.Equal({"""Width"" = 10", """Width"" = 12.5", """Width"" = 15", """Width"" = 17.5", """Width"" = 20"}, seen)
            ' Restoring the default writes the original 40 back into the equation.
            width.SetPropertyToDefault()
            Assert.Equal("""Width"" = 40", equations.Equation(0))
        End Using
    End Sub

End Class
