''' <summary>
''' Holds a material's physical properties as optional references to a small value class and writes
''' them out as an XML fragment. SaveToDesktop writes a physicalproperties element. Inside it goes
''' one self-closing child per property that is set, with a fixed display name and the property's
''' numeric value. Properties left as Nothing are skipped.
''' </summary>
Public Class c3D_Material_PhysicalProperties

    ''' <summary>
    ''' Each property stays Nothing until assigned, and a Nothing property is left out of the saved
    ''' output rather than written as zero.
    ''' </summary>
    Public EX As c3D_Material_PhysicalProperty

    Public NUXY As c3D_Material_PhysicalProperty

    Public GXY As c3D_Material_PhysicalProperty

    Public ALPX As c3D_Material_PhysicalProperty

    Public DENS As c3D_Material_PhysicalProperty

    Public KX As c3D_Material_PhysicalProperty

    Public C As c3D_Material_PhysicalProperty

    Public SIGXT As c3D_Material_PhysicalProperty

    Public SIGYLD As c3D_Material_PhysicalProperty

    Public RK As c3D_Material_PhysicalProperty

    'Saving
    Public Sub SaveToDesktop(ByRef objwriter As System.IO.StreamWriter)
        objwriter.Write("      <physicalproperties>" & vbNewLine)

        If EX IsNot Nothing Then
            ' The Double value is turned into text by concatenation, so its form follows the
            ' current culture's number formatting, such as the decimal separator.
            objwriter.Write("        <EX displayname=" & Chr(34) & "Elastic modulus" & Chr(34) & " value=" & Chr(34) & EX.value & Chr(34) & " />" & vbNewLine)
        End If

        If NUXY IsNot Nothing Then
            objwriter.Write("        <NUXY displayname=" & Chr(34) & "Poisson's ratio" & Chr(34) & " value=" & Chr(34) & NUXY.value & Chr(34) & " />" & vbNewLine)
        End If

        If GXY IsNot Nothing Then
            objwriter.Write("        <GXY displayname=" & Chr(34) & "Shear modulus" & Chr(34) & " value=" & Chr(34) & GXY.value & Chr(34) & " />" & vbNewLine)
        End If

        If ALPX IsNot Nothing Then
            objwriter.Write("        <ALPX displayname=" & Chr(34) & "Thermal expansion coefficient" & Chr(34) & " value=" & Chr(34) & ALPX.value & Chr(34) & " />" & vbNewLine)
        End If

        If DENS IsNot Nothing Then
            objwriter.Write("        <DENS displayname=" & Chr(34) & "Mass density" & Chr(34) & " value=" & Chr(34) & DENS.value & Chr(34) & " />" & vbNewLine)
        End If

        If KX IsNot Nothing Then
            objwriter.Write("        <KX displayname=" & Chr(34) & "Thermal conductivity" & Chr(34) & " value=" & Chr(34) & KX.value & Chr(34) & " />" & vbNewLine)
        End If

        If C IsNot Nothing Then
            objwriter.Write("        <C displayname=" & Chr(34) & "Specific heat" & Chr(34) & " value=" & Chr(34) & C.value & Chr(34) & " />" & vbNewLine)
        End If

        If SIGXT IsNot Nothing Then
            objwriter.Write("        <SIGXT displayname=" & Chr(34) & "Tensile strength" & Chr(34) & " value=" & Chr(34) & SIGXT.value & Chr(34) & " />" & vbNewLine)
        End If

        If SIGYLD IsNot Nothing Then
            objwriter.Write("        <SIGYLD displayname=" & Chr(34) & "Yield strength" & Chr(34) & " value=" & Chr(34) & SIGYLD.value & Chr(34) & " />" & vbNewLine)
        End If

        If RK IsNot Nothing Then
            objwriter.Write("        <RK displayname=" & Chr(34) & "Hardening factor" & Chr(34) & " value=" & Chr(34) & RK.value & Chr(34) & " />" & vbNewLine)
        End If

        ' The closing tag is written even when every property is Nothing, which gives an empty
        ' physicalproperties element.
        objwriter.Write("      </physicalproperties>" & vbNewLine)
    End Sub

End Class

''' <summary>
''' Carries one property's data. SaveToDesktop reads only value, so displayname, abbreviation and
''' units never reach the saved output.
''' </summary>
Public Class c3D_Material_PhysicalProperty

    Public displayname As String 'Why isn't this an attribute?

    Public abbreviation As String 'Why isn't this an attribute?

    ''' <summary>
    ''' Defaults to 0 when never set, and that 0 is written whenever the owning property reference
    ''' is not Nothing.
    ''' </summary>
    Public value As Double

    Public units As String 'Why isn't this an attribute?

End Class
