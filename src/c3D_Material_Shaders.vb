''' <summary>
''' Models a material's shader settings and reconciles them with tag-delimited strings supplied
''' through the add-in. c3D_Material_Shaders groups three optional shader objects, but its
''' SaveToDesktop writes only the pwshader2 child. Each shader class keeps a reference to its owning
''' material. CheckForDifferences walks that reference to name the database, group and material when
''' QueryMaterialDifference asks the user about a mismatched field. A Yes answer copies the parsed
''' value into the field; any other answer keeps the field and makes the method return True.
''' </summary>
Public Class c3D_Material_Shaders

    Public ParentMaterial As c3D_Material

    Public pwshader2 As c3D_Material_Shader_PWShader2

    Public cgshader2 As c3D_Material_Shader_CGShader2

    Public swtexture As c3D_Material_Shader_SWTexture

    'Initializing
    Public Sub New(ByRef parent_material As c3D_Material)
        ParentMaterial = parent_material
    End Sub

    'Saving
    Public Sub SaveToDesktop(ByRef objwriter As System.IO.StreamWriter)
        ' The shaders wrapper is written even when pwshader2 is Nothing. cgshader2 and swtexture
        ' are not serialized here, so only the pw shader can appear inside it.
        objwriter.Write("      <shaders>" & vbNewLine)

        If pwshader2 IsNot Nothing Then
            pwshader2.SaveToDesktop(objwriter)
        End If

        objwriter.Write("      </shaders>" & vbNewLine)
    End Sub

End Class

''' <summary>
''' Keeps name, new-shader flag and path as strings so each can be compared and assigned directly
''' against text parsed from the sync string.
''' </summary>
Public Class c3D_Material_Shader_PWShader2

    Public ParentMaterial As c3D_Material

    Public Name As String

    ''' <summary>
    ''' Held as text rather than Boolean so it matches the pw_isnewshader tag content verbatim.
    ''' SaveToDesktop does not write it.
    ''' </summary>
    Public isNewShader As String

    Public Path As String

    'Initialize
    Public Sub New(ByRef parent_material As c3D_Material)
        ParentMaterial = parent_material
    End Sub


    'Saving
    Public Sub SaveToDesktop(ByRef objwriter As System.IO.StreamWriter)
        ' Nothing is written unless both Name and Path are set. And evaluates both tests without
        ' short-circuiting, which does no harm here because neither test can throw.
        If Not Name Is Nothing And Not Path Is Nothing Then
            ' Escape turns XML-special characters into entities, so a name such as A & B is
            ' written as A &amp; B and the attribute stays well formed.
            objwriter.Write("        <pwshader2 name = " & Chr(34) & System.Security.SecurityElement.Escape(Name) & Chr(34) & " path=" & Chr(34) & System.Security.SecurityElement.Escape(Path) & Chr(34) & " />" & vbNewLine)
        End If
    End Sub

    'Syncing
    Public Function CheckForDifferences(ByRef pwshader_string As String, ByRef swaddin As SwAddin) As Boolean
        ' Stays False unless at least one mismatch gets an answer other than Yes.
        Dim needsToSync As Boolean = False

        Debug.Print(pwshader_string)
        ' Empty or whitespace-only input has nothing to compare, so it returns False without
        ' prompting. The string must not be Nothing, because Trim runs before the Try.
        If pwshader_string.Trim = "" Then
            Return False
        End If

        ' Each value is cut out with nested Split calls. For '<pw_name>X</pw_name>', splitting on
        ' the opening tag and taking item 1 gives 'X</pw_name>', and splitting that on the closing
        ' tag and taking item 0 gives 'X'. If a tag is missing, item 1 does not exist, the call
        ' throws, and the Catch ends all later checks.
        Try

            'pw_name
            Dim shader_name As String = Split(Split(pwshader_string, "<pw_name>")(1), "</pw_name>")(0)

            'Name
            If Name <> shader_name Then
                ' The prompt shows database, group and material names, a field label and both
                ' values. The parent chain must be set, or this throws into the Catch.
                Dim result As MsgBoxResult = swaddin.QueryMaterialDifference(ParentMaterial.ParentCategory.ParentDatabase.Name,
                                                                         ParentMaterial.ParentCategory.GroupName,
                                                                         ParentMaterial.Name,
                                                                         "PW Shader Name",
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

            'pw_isnewshader
            Dim shader_isnewshader As String = Split(Split(pwshader_string, "<pw_isnewshader>")(1), "</pw_isnewshader>")(0)

            'isNewShader
            If isNewShader <> shader_isnewshader Then
                ' VB string comparison treats Nothing as empty, so an unset field against an empty
                ' tag raises no prompt.
                Dim result As MsgBoxResult = swaddin.QueryMaterialDifference(ParentMaterial.ParentCategory.ParentDatabase.Name,
                                                                         ParentMaterial.ParentCategory.GroupName,
                                                                         ParentMaterial.Name,
                                                                         "PW Shader - Is New Shader",
                                                                         isNewShader,
                                                                         shader_isnewshader)
                If result = MsgBoxResult.Yes Then
                    'Use c3D Value
                    isNewShader = shader_isnewshader
                Else
                    'Keep Sw value
                    needsToSync = True
                End If
            End If

            'pw_path
            Dim shader_path As String = Split(Split(pwshader_string, "<pw_path>")(1), "</pw_path>")(0)

            'Path
            If Path <> shader_path Then
                ' The path is checked last, so a missing pw_path tag skips only this check, and
                ' the earlier name and flag decisions stand.
                Dim result As MsgBoxResult = swaddin.QueryMaterialDifference(ParentMaterial.ParentCategory.ParentDatabase.Name,
                                                                         ParentMaterial.ParentCategory.GroupName,
                                                                         ParentMaterial.Name,
                                                                         "PW Shader Path",
                                                                         Path,
                                                                         shader_path)
                If result = MsgBoxResult.Yes Then
                    'Use c3D Value
                    Path = shader_path
                Else
                    'Keep Sw value
                    needsToSync = True
                End If
            End If

        Catch e As Exception
            ' The exception is only printed to the debug output. The caller gets the flag as it
            ' stood when the exception happened.
            Debug.Print(e.Message)
            Debug.Print(e.Source)
            Debug.Print(e.StackTrace)
        End Try

        Return needsToSync
    End Function

End Class

''' <summary>
''' Holds the cg shader's name and ignores-color flag as text. These values are reconciled with the
''' sync string, but the shaders element never saves them.
''' </summary>
Public Class c3D_Material_Shader_CGShader2

    Public ParentMaterial As c3D_Material

    Public Name As String

    Public IgnoresColor As String

    'Initialize
    Public Sub New(ByRef parent_material As c3D_Material)
        ParentMaterial = parent_material
    End Sub

    'Syncing
    Public Function CheckForDifferences(ByRef cgshader_string As String, ByRef swaddin As SwAddin) As Boolean

        Dim needsToSync As Boolean = False

        Debug.Print(cgshader_string)
        ' Blank input means there is nothing to reconcile, so it returns False with no prompt. A
        ' Nothing string throws before the Try is reached.
        If cgshader_string.Trim = "" Then
            Return False
        End If

        Try

            'cg_name
            Dim shader_name As String = Split(Split(cgshader_string, "<cg_name>")(1), "</cg_name>")(0)

            'Name
            If Name <> shader_name Then
                ' Follows the same pattern as the pw shader: Yes adopts the parsed name, and any
                ' other answer raises the flag.
                Dim result As MsgBoxResult = swaddin.QueryMaterialDifference(ParentMaterial.ParentCategory.ParentDatabase.Name,
                                                                         ParentMaterial.ParentCategory.GroupName,
                                                                         ParentMaterial.Name,
                                                                         "CG Shader Name",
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

            'cg_ignorescolor
            Dim shader_ignorescolor As String = Split(Split(cgshader_string, "<cg_ignorescolor>")(1), "</cg_ignorescolor>")(0)

            'IgnoresColor
            If IgnoresColor <> shader_ignorescolor Then
                ' Reached only if the cg_name tag parsed. A missing cg_ignorescolor tag throws
                ' into the Catch, and the name decision already made is kept.
                Dim result As MsgBoxResult = swaddin.QueryMaterialDifference(ParentMaterial.ParentCategory.ParentDatabase.Name,
                                                                         ParentMaterial.ParentCategory.GroupName,
                                                                         ParentMaterial.Name,
                                                                         "CG Shader - Ignores Color",
                                                                         IgnoresColor,
                                                                         shader_ignorescolor)
                If result = MsgBoxResult.Yes Then
                    'Use c3D Value
                    IgnoresColor = shader_ignorescolor
                Else
                    'Keep Sw value
                    needsToSync = True
                End If
            End If

        Catch e As Exception
            Debug.Print(e.Message)
            Debug.Print(e.Source)
            Debug.Print(e.StackTrace)
        End Try

        Return needsToSync
    End Function

End Class

''' <summary>
''' Holds only a texture path, which is reconciled against the swtexture_path tag and is not written
''' by the shaders element.
''' </summary>
Public Class c3D_Material_Shader_SWTexture

    Public ParentMaterial As c3D_Material

    Public Path As String

    'initialzing
    Public Sub New(ByRef parent_material As c3D_Material)
        ParentMaterial = parent_material
    End Sub

    'syncing
    Public Function CheckForDifferences(ByRef swtexture_string As String, ByRef swaddin As SwAddin) As Boolean

        Dim needsToSync As Boolean = False

        Debug.Print(swtexture_string)
        ' Blank input returns False immediately, so no tag lookup or prompt happens.
        If swtexture_string.Trim = "" Then
            Return False
        End If

        Try

            'swtexture_path
            Dim shader_path As String = Split(Split(swtexture_string, "<swtexture_path>")(1), "</swtexture_path>")(0)

            'Path
            If Path <> shader_path Then
                Dim result As MsgBoxResult = swaddin.QueryMaterialDifference(ParentMaterial.ParentCategory.ParentDatabase.Name,
                                                                         ParentMaterial.ParentCategory.GroupName,
                                                                         ParentMaterial.Name,
                                                                         "SW Texture Path",
                                                                         Path,
                                                                         shader_path)
                ' Yes replaces Path with the parsed text. Otherwise the path is kept and True is
                ' returned, meaning the two sides still differ.
                If result = MsgBoxResult.Yes Then
                    'Use c3D Value
                    Path = shader_path
                Else
                    'Keep Sw value
                    needsToSync = True
                End If
            End If

        Catch e As Exception
            Debug.Print(e.Message)
            Debug.Print(e.Source)
            Debug.Print(e.StackTrace)
        End Try

        Return needsToSync
    End Function

End Class
