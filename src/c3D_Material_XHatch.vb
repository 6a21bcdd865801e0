''' <summary>
''' Holds a material's crosshatch name, angle and scale as strings, writes them as one xhatch
''' element, and reconciles them with a tag-delimited string from the add-in. CheckForDifferences
''' reads name, scale and angle in that order and prompts once for each mismatch. A Yes answer
''' adopts the parsed value; any other answer makes it return True to show the two sides still
''' differ.
''' </summary>
Public Class c3D_Material_XHatch

    Public ParentMaterial As c3D_Material

    Public Name As String

    Public Angle As String

    Public Scale As String

    'Initializing
    Public Sub New(ByRef parent_material As c3D_Material)
        ParentMaterial = parent_material
    End Sub

    'Saving
    Public Sub SaveToDesktop(ByRef objwriter As System.IO.StreamWriter)
        ' Only Name is XML-escaped, so 'A & B' becomes 'A &amp; B'. Angle and Scale are written as
        ' given and must not contain quotes.
        objwriter.Write("      <xhatch name=" & Chr(34) & System.Security.SecurityElement.Escape(Name) & Chr(34) & " angle=" & Chr(34) & Angle & Chr(34) & " scale=" & Chr(34) & Scale & Chr(34) & " />" & vbNewLine)
    End Sub

    'Syncing
    Public Function CheckForDifferences(ByRef xhatch_string As String, ByRef swaddin As SwAddin) As Boolean

        ' Becomes True only when a mismatch gets an answer other than Yes.
        Dim needsToSync As Boolean = False

        Debug.Print(xhatch_string)
        ' Blank input returns False without prompting. A Nothing string throws here, because this
        ' runs before the Try.
        If xhatch_string.Trim = "" Then
            Return False
        End If

        ' For '<xh_scale>2</xh_scale>', splitting on the opening tag and taking item 1 gives
        ' '2</xh_scale>', and splitting on the closing tag and taking item 0 gives '2'. A missing
        ' tag throws into the Catch.
        Try

            'xh_name
            Dim shader_name As String = Split(Split(xhatch_string, "<xh_name>")(1), "</xh_name>")(0)

            'Name
            If Name <> shader_name Then
                ' The values are compared as text, so an unset field, which VB treats as empty,
                ' matches an empty tag without prompting.
                Dim result As MsgBoxResult = swaddin.QueryMaterialDifference(ParentMaterial.ParentCategory.ParentDatabase.Name,
                                                                         ParentMaterial.ParentCategory.GroupName,
                                                                         ParentMaterial.Name,
                                                                         "XHatch Name",
                                                                         Name,
                                                                         shader_name)
                If result = MsgBoxResult.Yes Then
                    'Use c3D Value
                    Name = shader_name
                Else
                    'Keep Sw value
                    needsToSync = True
                End If
            End If

            'xh_scale
            Dim shader_scale As String = Split(Split(xhatch_string, "<xh_scale>")(1), "</xh_scale>")(0)

            'Scale
            If Scale <> shader_scale Then
                ' Scale is read before angle, so a missing xh_angle tag still leaves the name and
                ' scale decisions in place.
                Dim result As MsgBoxResult = swaddin.QueryMaterialDifference(ParentMaterial.ParentCategory.ParentDatabase.Name,
                                                                         ParentMaterial.ParentCategory.GroupName,
                                                                         ParentMaterial.Name,
                                                                         "XHatch Scale",
                                                                         Scale,
                                                                         shader_scale)
                If result = MsgBoxResult.Yes Then
                    'Use c3D Value
                    Scale = shader_scale
                Else
                    'Keep Sw value
                    needsToSync = True
                End If
            End If

            'xh_angle
            Dim shader_angle As String = Split(Split(xhatch_string, "<xh_angle>")(1), "</xh_angle>")(0)

            'Angle
            If Angle <> shader_angle Then
                ' Angle is compared as text, so '45' and '45.0' count as different and prompt.
                Dim result As MsgBoxResult = swaddin.QueryMaterialDifference(ParentMaterial.ParentCategory.ParentDatabase.Name,
                                                                         ParentMaterial.ParentCategory.GroupName,
                                                                         ParentMaterial.Name,
                                                                         "XHatch Angle",
                                                                         Angle,
                                                                         shader_angle)
                If result = MsgBoxResult.Yes Then
                    'Use c3D Value
                    Angle = shader_angle
                Else
                    'Keep Sw value
                    needsToSync = True
                End If
            End If

        Catch e As Exception
            ' The error is printed to the debug output and the method falls through to return the
            ' flag gathered so far.
            Debug.Print(e.Message)
            Debug.Print(e.Source)
            Debug.Print(e.StackTrace)
        End Try

        Return needsToSync
    End Function

End Class
