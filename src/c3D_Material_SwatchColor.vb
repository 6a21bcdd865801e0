''' <summary>
''' Holds a material's swatch colour, which is an RGB string plus an optional set of optical values.
''' It writes them as XML and reconciles them with a tag-delimited string from the add-in.
''' SaveToDesktop writes RGB as an attribute and passes the optical child to
''' c3D_Material_SwatchColor_Optical. CheckForDifferences compares RGB and then six optical values
''' in a fixed order, prompting once for each mismatch through QueryMaterialDifference. It returns
''' True when any mismatch gets an answer other than Yes.
''' </summary>
Public Class c3D_Material_SwatchColor

    Public ParentMaterial As c3D_Material

    ''' <summary>
    ''' Stored, compared and written as plain text. It is written without escaping, so it must not
    ''' contain quote characters.
    ''' </summary>
    Public RGB As String

    ''' <summary>
    ''' Optional when saving, but CheckForDifferences needs it set. If it is Nothing, the first
    ''' optical comparison throws into the Catch, so only RGB is reconciled.
    ''' </summary>
    Public SWColorSwatchOptical As c3D_Material_SwatchColor_Optical

    'Initializing
    Public Sub New(ByRef parent_material As c3D_Material)
        ParentMaterial = parent_material
    End Sub

    'Saving
    Public Sub SaveToDesktop(ByRef objwriter As System.IO.StreamWriter)
        ' RGB is concatenated unchanged. A Nothing RGB gives an empty attribute value.
        objwriter.Write("      <swatchcolor RGB=" & Chr(34) & RGB & Chr(34) & ">" & vbNewLine)

        If Not SWColorSwatchOptical Is Nothing Then
            SWColorSwatchOptical.SaveToDesktop(objwriter)
        End If

        ' The closing tag keeps the element balanced whether or not the optical child was written.
        objwriter.Write("      </swatchcolor>" & vbNewLine)
    End Sub

    'Syncing
    Public Function CheckForDifferences(ByRef swatchcolor_string As String, ByRef swaddin As SwAddin) As Boolean

        Dim needsToSync As Boolean = False

        Debug.Print(swatchcolor_string)
        ' Blank input means nothing to reconcile, so it returns False with no prompts. The string
        ' must not be Nothing, because Trim runs before the Try.
        If swatchcolor_string.Trim = "" Then
            Return False
        End If

        ' Tags are read one at a time just before each comparison. A missing tag throws at its
        ' Split and skips every later field, while decisions already made stay applied.
        Try

            'sc_rgb
            Dim swatchcolor_rgb As String = Split(Split(swatchcolor_string, "<sc_rgb>")(1), "</sc_rgb>")(0)

            'RGB
            If RGB <> swatchcolor_rgb Then
                ' The RGB strings are compared as text, so '255,0,0' and '255, 0, 0' count as
                ' different and prompt.
                Dim result As MsgBoxResult = swaddin.QueryMaterialDifference(ParentMaterial.ParentCategory.ParentDatabase.Name,
                                                                         ParentMaterial.ParentCategory.GroupName,
                                                                         ParentMaterial.Name,
                                                                         "Swatch Color - RGB",
                                                                         RGB,
                                                                         swatchcolor_rgb)
                If result = MsgBoxResult.Yes Then
                    'Use c3D Value
                    RGB = swatchcolor_rgb
                Else
                    'Keep Sw value
                    needsToSync = True
                End If
            End If

            'sc_ambient
            Dim swatchcolor_ambient As String = Split(Split(swatchcolor_string, "<sc_ambient>")(1), "</sc_ambient>")(0)

            'Ambient
            If SWColorSwatchOptical.Ambient <> swatchcolor_ambient Then
                ' Reaching this prompt means the numeric comparison found a difference. Comparing
                ' a Double with a String converts the tag text to a number first, so '0.50'
                ' against 0.5 never prompts. Text that is not a number throws into the Catch.
                Dim result As MsgBoxResult = swaddin.QueryMaterialDifference(ParentMaterial.ParentCategory.ParentDatabase.Name,
                                                                         ParentMaterial.ParentCategory.GroupName,
                                                                         ParentMaterial.Name,
                                                                         "Swatch Color - Ambient Color",
                                                                         SWColorSwatchOptical.Ambient.ToString,
                                                                         swatchcolor_ambient)
                ' Assigning the tag text converts it to Double using the current culture's number
                ' format.
                If result = MsgBoxResult.Yes Then
                    'Use c3D Value
                    SWColorSwatchOptical.Ambient = swatchcolor_ambient
                Else
                    'Keep Sw value
                    needsToSync = True
                End If
            End If

            'sc_transparency
            Dim swatchcolor_transparency As String = Split(Split(swatchcolor_string, "<sc_transparency>")(1), "</sc_transparency>")(0)

            'Transparency
            If SWColorSwatchOptical.Transparency <> swatchcolor_transparency Then
                ' Transparency goes through the same convert, compare and prompt steps. Getting
                ' here means the Ambient check did not throw.
                Dim result As MsgBoxResult = swaddin.QueryMaterialDifference(ParentMaterial.ParentCategory.ParentDatabase.Name,
                                                                         ParentMaterial.ParentCategory.GroupName,
                                                                         ParentMaterial.Name,
                                                                         "Swatch Color - Transparency",
                                                                         SWColorSwatchOptical.Transparency.ToString,
                                                                         swatchcolor_transparency)
                If result = MsgBoxResult.Yes Then
                    'Use c3D Value
                    SWColorSwatchOptical.Transparency = swatchcolor_transparency
                Else
                    'Keep Sw value
                    needsToSync = True
                End If
            End If

            'sc_diffuse
            Dim swatchcolor_diffuse As String = Split(Split(swatchcolor_string, "<sc_diffuse>")(1), "</sc_diffuse>")(0)

            'Diffuse
            If SWColorSwatchOptical.Diffuse <> swatchcolor_diffuse Then
                ' ToString shows the current Double in the prompt, so the user sees both values as
                ' text.
                Dim result As MsgBoxResult = swaddin.QueryMaterialDifference(ParentMaterial.ParentCategory.ParentDatabase.Name,
                                                                         ParentMaterial.ParentCategory.GroupName,
                                                                         ParentMaterial.Name,
                                                                         "Swatch Color - Diffuse",
                                                                         SWColorSwatchOptical.Diffuse.ToString,
                                                                         swatchcolor_diffuse)
                If result = MsgBoxResult.Yes Then
                    'Use c3D Value
                    SWColorSwatchOptical.Diffuse = swatchcolor_diffuse
                Else
                    'Keep Sw value
                    needsToSync = True
                End If
            End If

            'sc_specularity
            Dim swatchcolor_specularity As String = Split(Split(swatchcolor_string, "<sc_specularity>")(1), "</sc_specularity>")(0)

            'Specularity
            If SWColorSwatchOptical.Specularity <> swatchcolor_specularity Then
                ' Each Yes changes only the field just asked about. A later failure does not undo
                ' earlier answers.
                Dim result As MsgBoxResult = swaddin.QueryMaterialDifference(ParentMaterial.ParentCategory.ParentDatabase.Name,
                                                                         ParentMaterial.ParentCategory.GroupName,
                                                                         ParentMaterial.Name,
                                                                         "Swatch Color - Specularity",
                                                                         SWColorSwatchOptical.Specularity.ToString,
                                                                         swatchcolor_specularity)
                If result = MsgBoxResult.Yes Then
                    'Use c3D Value
                    SWColorSwatchOptical.Specularity = swatchcolor_specularity
                Else
                    'Keep Sw value
                    needsToSync = True
                End If
            End If

            'sc_shininess
            Dim swatchcolor_shininess As String = Split(Split(swatchcolor_string, "<sc_shininess>")(1), "</sc_shininess>")(0)

            'Shininess
            If SWColorSwatchOptical.Shininess <> swatchcolor_shininess Then
                ' Shininess is compared as a number like the others, so text such as '10' and
                ' '10.0' counts as equal.
                Dim result As MsgBoxResult = swaddin.QueryMaterialDifference(ParentMaterial.ParentCategory.ParentDatabase.Name,
                                                                         ParentMaterial.ParentCategory.GroupName,
                                                                         ParentMaterial.Name,
                                                                         "Swatch Color - Shininess",
                                                                         SWColorSwatchOptical.Shininess.ToString,
                                                                         swatchcolor_shininess)
                If result = MsgBoxResult.Yes Then
                    'Use c3D Value
                    SWColorSwatchOptical.Shininess = swatchcolor_shininess
                Else
                    'Keep Sw value
                    needsToSync = True
                End If
            End If

            'sc_emission
            Dim swatchcolor_emission As String = Split(Split(swatchcolor_string, "<sc_emission>")(1), "</sc_emission>")(0)

            'Emission
            If SWColorSwatchOptical.Emission <> swatchcolor_emission Then
                ' Emission is checked last. Reaching it means every earlier tag was present and
                ' numeric.
                Dim result As MsgBoxResult = swaddin.QueryMaterialDifference(ParentMaterial.ParentCategory.ParentDatabase.Name,
                                                                         ParentMaterial.ParentCategory.GroupName,
                                                                         ParentMaterial.Name,
                                                                         "Swatch Color - Emission Color",
                                                                         SWColorSwatchOptical.Emission.ToString,
                                                                         swatchcolor_emission)
                If result = MsgBoxResult.Yes Then
                    'Use c3D Value
                    SWColorSwatchOptical.Emission = swatchcolor_emission
                Else
                    'Keep Sw value
                    needsToSync = True
                End If
            End If

        Catch e As Exception
            ' Errors are only printed to the debug output, and the flag collected so far is what
            ' the caller receives.
            Debug.Print(e.Message)
            Debug.Print(e.Source)
            Debug.Print(e.StackTrace)
        End Try

        Return needsToSync
    End Function

End Class

''' <summary>
''' Keeps six optical values as Double, which are written as attributes by its own SaveToDesktop and
''' compared by the parent swatch colour.
''' </summary>
Public Class c3D_Material_SwatchColor_Optical

    Public ParentSwatchColor As c3D_Material_SwatchColor

    Public Ambient As Double

    Public Transparency As Double

    Public Diffuse As Double

    Public Specularity As Double

    Public Shininess As Double

    Public Emission As Double

    'Initializing
    Public Sub New(ByRef parent_swatchcolor As c3D_Material_SwatchColor)
        ParentSwatchColor = parent_swatchcolor
    End Sub

    'Saving
    Public Sub SaveToDesktop(ByRef objwriter As System.IO.StreamWriter)
        ' Each Double is formatted with current culture settings. The element name has a namespace
        ' prefix, so a namespace-aware parser needs that prefix declared in the enclosing
        ' document.
        objwriter.Write("        <sldcolorswatch:Optical Ambient=" & Chr(34) & Ambient & Chr(34) & " Transparency=" & Chr(34) & Transparency & Chr(34) & " Diffuse=" & Chr(34) & Diffuse & Chr(34) & " Specularity=" & Chr(34) & Specularity & Chr(34) & " Shininess=" & Chr(34) & Shininess & Chr(34) & " Emission=" & Chr(34) & Emission & Chr(34) & "/>" & vbNewLine)
    End Sub

    'Syncing
    Public Function CheckForDifferences(ByRef swatchcoloroptical_string As String, ByRef swaddin As SwAddin) As Boolean

        ' Returns False without reading its arguments. The optical values are reconciled by the
        ' parent swatch colour's CheckForDifferences instead.
        Return False
    End Function

End Class
