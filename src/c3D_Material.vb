''' <summary>
''' Holds one material and moves it between three forms. It reads a tagged server string in
''' LoadFromC3DFile and CheckForDifferences, sends a URL-encoded query in UploadMaterial, and writes
''' a nested element block in SaveToDesktop. Every parse takes the text between the first opening
''' tag and the next closing tag by splitting twice. The shader, swatch color, crosshatch and
''' physical-property objects are built during loading, and most of them save or compare themselves.
''' ParentCategory and its ParentDatabase must be set before saving or comparing, because status
''' text and prompts read their names. SaveToC3D uses c3d_match so a material is uploaded only while
''' that flag is False.
''' </summary>
Public Class c3D_Material

    ''' <summary>
    ''' Backing field for Name. It starts with a fixed placeholder until a load, a comparison or the
    ''' setter replaces it.
    ''' </summary>
    Private tname As String = "tluafed"
    Public description As String
    Public GUID As String
    Public ParentCategory As c3D_MaterialsGroup
    Private tmaterial As SldWorks.RenderMaterial
    Public matid As String
    Public envdata, appdata, propertysource As String
    Public physicalproperties As c3D_Material_PhysicalProperties
    Public shaders As c3D_Material_Shaders
    Public swatchcolor As c3D_Material_SwatchColor
    Public xhatch As c3D_Material_XHatch
    Public custom As c3D_Material_Custom
    ''' <summary>
    ''' False means the material has not been uploaded in this session. SaveToC3D sets it True only
    ''' after UploadMaterial returns without an exception, and skips the upload while it is True.
    ''' </summary>
    Public c3d_match As Boolean = False
    Public c3d_id As String
    Public c3d_identical As Boolean = True

    Property Name() As String
        Get
            Name = tname
        End Get
        Set(ByVal value As String)
            tname = value
        End Set
    End Property

    ''' <summary>
    ''' The status text reads ParentCategory.ParentDatabase before the Try, so a missing parent
    ''' throws to the caller. Any failure inside UploadMaterial is only printed to debug output. In
    ''' that case GUID and c3d_match stay as they were, so a later call tries again and the caller
    ''' gets no signal of the failure.
    ''' </summary>
    Sub SaveToC3D(ByRef wwconn As c3D_Connection, ByRef useraddin As SwAddin)
        useraddin.SetStatusBarText("telveTro | Saving to server: " & ParentCategory.ParentDatabase.Name & " \ " & ParentCategory.GroupName & " \ " & Name)

        If c3d_match = False Then
            Try
                ' Whatever text the server returns becomes the GUID, which SaveToDesktop later
                ' writes into the custom property.
                GUID = UploadMaterial(wwconn)
                c3d_match = True
            Catch ex As Exception
                Debug.Print(ex.Message)
                Debug.Print(ex.Source)
                Debug.Print(ex.StackTrace)
            End Try

        End If
    End Sub

    ''' <summary>
    ''' Returns True when any field or section still differs from the server string after the user
    ''' has been asked. For the name and the description, a Yes answer adopts the server value and
    ''' clears that difference; any other answer keeps the local value and marks a difference.
    ''' Example: the names differ and the user answers No, the descriptions match and no section
    ''' reports anything, so the result is True.
    ''' </summary>
    Function CheckForDifferences(ByRef materialstring As String, ByRef swaddin As SwAddin) As Boolean
        Dim differences As Boolean = False

        Dim matchMade As Boolean

        ' Example: "<mat_name>Steel</mat_name>" splits into "" and "Steel</mat_name>", and the
        ' second split yields "Steel". These splits have no Try, so a string missing either tag
        ' raises an index error to the caller.
        Dim tmatname = Split(Split(materialstring, "<mat_name>")(1), "</mat_name>")(0)
        Dim tmatdescr = Split(Split(materialstring, "<mat_description>")(1), "</mat_description>")(0)


        If Not Name = tmatname Then
            Dim Result As MsgBoxResult

            ' The name is checked first, so a Yes here means the description prompt and every
            ' section prompt already show the adopted name.
            Result = swaddin.QueryMaterialDifference(ParentCategory.ParentDatabase.Name, ParentCategory.GroupName, Name, "Material Name", Name, tmatname)

            If Result = MsgBoxResult.Yes Then
                Name = tmatname
            Else
                differences = True
            End If
        End If

        If Not description = tmatdescr Then
            Dim Result As MsgBoxResult

            Result = swaddin.QueryMaterialDifference(ParentCategory.ParentDatabase.Name, ParentCategory.GroupName, Name, "Material Description", description, tmatdescr)

            If Result = MsgBoxResult.Yes Then
                description = tmatdescr
            Else
                differences = True
            End If
        End If

        ' Missing sections are created empty so every section is compared against the server text.
        ' As a side effect, the material keeps these new objects afterwards, and UploadMaterial
        ' and SaveToDesktop, which skip only Nothing members, will then include them.
        If shaders Is Nothing Then
            shaders = New c3D_Material_Shaders(Me)
        End If
        If shaders.pwshader2 Is Nothing Then
            shaders.pwshader2 = New c3D_Material_Shader_PWShader2(Me)
        End If
        Dim tmatshader2 = Split(Split(materialstring, "<pwshader>")(1), "</pwshader>")(0)
        ' As used here, a True result from the section's own comparison counts as a remaining
        ' difference.
        matchMade = shaders.pwshader2.CheckForDifferences(tmatshader2, swaddin)
        If matchMade = True Then
            differences = True
        End If

        If shaders.cgshader2 Is Nothing Then
            shaders.cgshader2 = New c3D_Material_Shader_CGShader2(Me)
        End If
        ' Each section is cut from the whole string by its own tag pair, not from inside the
        ' pwshader section.
        Dim tmatshader3 = Split(Split(materialstring, "<cgshader>")(1), "</cgshader>")(0)
        matchMade = shaders.cgshader2.CheckForDifferences(tmatshader3, swaddin)
        If matchMade = True Then
            differences = True
        End If

        If shaders.swtexture Is Nothing Then
            shaders.swtexture = New c3D_Material_Shader_SWTexture(Me)
        End If
        Dim tmatshader4 = Split(Split(materialstring, "<swtexture>")(1), "</swtexture>")(0)
        matchMade = shaders.swtexture.CheckForDifferences(tmatshader4, swaddin)
        If matchMade = True Then
            differences = True
        End If

        If swatchcolor Is Nothing Then
            swatchcolor = New c3D_Material_SwatchColor(Me)
        End If
        Dim tmatswatchcolor = Split(Split(materialstring, "<swatchcolor>")(1), "</swatchcolor>")(0)
        matchMade = swatchcolor.CheckForDifferences(tmatswatchcolor, swaddin)
        If matchMade = True Then
            differences = True
        End If

        If xhatch Is Nothing Then
            xhatch = New c3D_Material_XHatch(Me)
        End If
        Dim tmatxhatch = Split(Split(materialstring, "<xhatch>")(1), "</xhatch>")(0)
        matchMade = xhatch.CheckForDifferences(tmatxhatch, swaddin)
        If matchMade = True Then
            differences = True
        End If

        Return differences
    End Function

    ''' <summary>
    ''' Builds one GET query. Every value is URL-encoded, so spaces, ampersands and slashes in names
    ''' or paths cannot break the parameter list. A parameter group is appended only when its object
    ''' is not Nothing, so absent sections simply leave their keys out. The response text is
    ''' returned unchanged, and errors from DownloadURL are not caught here.
    ''' </summary>
    Function UploadMaterial(ByRef wwconn As c3D_Connection) As String
        Dim requeststring, responsestring As String

        'upload material
        requeststring = "https://api.cadlibrary.example/SolidWorks/4_2/material/upload_material.php?"
        requeststring += "userid=" & System.Web.HttpUtility.UrlEncode(wwconn.UserID)
        requeststring += "&categoryid=" & System.Web.HttpUtility.UrlEncode(ParentCategory.c3d_id)
        requeststring += "&n=" & System.Web.HttpUtility.UrlEncode(Name)
        requeststring += "&d=" & System.Web.HttpUtility.UrlEncode(description)
        requeststring += "&g=" & System.Web.HttpUtility.UrlEncode(GUID)

        ' The color and optical values go inside the swatch block, so a swatch without an optical
        ' part sends only sc_r.
        If Not shaders Is Nothing Then
            If Not shaders.pwshader2 Is Nothing Then
                requeststring += "&p_n=" & System.Web.HttpUtility.UrlEncode(shaders.pwshader2.Name)
                requeststring += "&p_i=" & System.Web.HttpUtility.UrlEncode(shaders.pwshader2.isNewShader)
                requeststring += "&p_p=" & System.Web.HttpUtility.UrlEncode(shaders.pwshader2.Path)
            End If
            If Not shaders.cgshader2 Is Nothing Then
                requeststring += "&c_n=" & System.Web.HttpUtility.UrlEncode(shaders.cgshader2.Name)
                requeststring += "&c_i=" & System.Web.HttpUtility.UrlEncode(shaders.cgshader2.IgnoresColor)
            End If
            If Not shaders.swtexture Is Nothing Then
                requeststring += "&s_p=" & System.Web.HttpUtility.UrlEncode(shaders.swtexture.Path)
            End If
        End If

        If Not swatchcolor Is Nothing Then
            requeststring += "&sc_r=" & System.Web.HttpUtility.UrlEncode(swatchcolor.RGB)
            If Not swatchcolor.SWColorSwatchOptical Is Nothing Then
                requeststring += "&sc_a=" & System.Web.HttpUtility.UrlEncode(swatchcolor.SWColorSwatchOptical.Ambient)
                requeststring += "&sc_t=" & System.Web.HttpUtility.UrlEncode(swatchcolor.SWColorSwatchOptical.Transparency)
                requeststring += "&sc_d=" & System.Web.HttpUtility.UrlEncode(swatchcolor.SWColorSwatchOptical.Diffuse)
                requeststring += "&sc_s=" & System.Web.HttpUtility.UrlEncode(swatchcolor.SWColorSwatchOptical.Specularity)
                requeststring += "&sc_h=" & System.Web.HttpUtility.UrlEncode(swatchcolor.SWColorSwatchOptical.Shininess)
                requeststring += "&sc_e=" & System.Web.HttpUtility.UrlEncode(swatchcolor.SWColorSwatchOptical.Emission)
            End If
        End If

        If Not xhatch Is Nothing Then
            requeststring += "&x_n=" & System.Web.HttpUtility.UrlEncode(xhatch.Name)
            requeststring += "&x_a=" & System.Web.HttpUtility.UrlEncode(xhatch.Angle)
            requeststring += "&x_s=" & System.Web.HttpUtility.UrlEncode(xhatch.Scale)
        End If

        ' Each of the ten properties is optional on its own. After LoadFromC3DFile, however, all
        ' ten exist, so every pp_ key is sent.
        If Not physicalproperties Is Nothing Then
            If Not physicalproperties.EX Is Nothing Then
                requeststring += "&pp_ex=" & System.Web.HttpUtility.UrlEncode(physicalproperties.EX.value)
            End If
            If Not physicalproperties.NUXY Is Nothing Then
                requeststring += "&pp_nuxy=" & System.Web.HttpUtility.UrlEncode(physicalproperties.NUXY.value)
            End If
            If Not physicalproperties.GXY Is Nothing Then
                requeststring += "&pp_gxy=" & System.Web.HttpUtility.UrlEncode(physicalproperties.GXY.value)
            End If
            If Not physicalproperties.ALPX Is Nothing Then
                requeststring += "&pp_alpx=" & System.Web.HttpUtility.UrlEncode(physicalproperties.ALPX.value)
            End If
            If Not physicalproperties.DENS Is Nothing Then
                requeststring += "&pp_dens=" & System.Web.HttpUtility.UrlEncode(physicalproperties.DENS.value)
            End If
            If Not physicalproperties.KX Is Nothing Then
                requeststring += "&pp_kx=" & System.Web.HttpUtility.UrlEncode(physicalproperties.KX.value)
            End If
            If Not physicalproperties.C Is Nothing Then
                requeststring += "&pp_c=" & System.Web.HttpUtility.UrlEncode(physicalproperties.C.value)
            End If
            If Not physicalproperties.SIGXT Is Nothing Then
                requeststring += "&pp_sigxt=" & System.Web.HttpUtility.UrlEncode(physicalproperties.SIGXT.value)
            End If
            If Not physicalproperties.SIGYLD Is Nothing Then
                requeststring += "&pp_sigyld=" & System.Web.HttpUtility.UrlEncode(physicalproperties.SIGYLD.value)
            End If
            If Not physicalproperties.RK Is Nothing Then
                requeststring += "&pp_rk=" & System.Web.HttpUtility.UrlEncode(physicalproperties.RK.value)
            End If
        End If

        responsestring = wwconn.DownloadURL(requeststring)

        Return responsestring
    End Function

    ''' <summary>
    ''' Writes one material element indented four spaces and leaves the surrounding elements and the
    ''' writer's lifetime to the caller. The children go in a fixed order: crosshatch, shaders,
    ''' swatch color, physical properties, then the custom block. Each child is written only when
    ''' its object exists.
    ''' </summary>
    Sub SaveToDesktop(ByRef objWriter As System.IO.StreamWriter, ByRef useraddin As SwAddin)
        useraddin.SetStatusBarText("telveTro | Saving to desktop: " & ParentCategory.ParentDatabase.Name & " \ " & ParentCategory.GroupName & " \ " & Name)

        Dim matstring As String
        matstring = "material"
        'save string mat
        ' Name and description are escaped, so quotes, ampersands and angle brackets stay text.
        matstring += " name=""" & System.Security.SecurityElement.Escape(Name) & """"
        matstring += " description=""" & System.Security.SecurityElement.Escape(description) & """"
        ' propertysource and appdata are always written empty; the fields of the same names are
        ' not used here.
        matstring += " propertysource=""" & "" & """"
        matstring += " appdata=""" & "" & """"
        objWriter.Write("    " & "<" & matstring & ">" & vbNewLine)

        If Not xhatch Is Nothing Then xhatch.SaveToDesktop(objWriter)
        If Not shaders Is Nothing Then shaders.SaveToDesktop(objWriter)
        If Not swatchcolor Is Nothing Then swatchcolor.SaveToDesktop(objWriter)
        If Not physicalproperties Is Nothing Then physicalproperties.SaveToDesktop(objWriter)

        objWriter.Write("      <custom>" & vbNewLine)
        ' The server GUID is kept as a custom property named c3D, so it stays with the desktop
        ' file. A Nothing GUID concatenates as empty text, which gives value="".
        objWriter.Write("        <prop name=""c3D"" description="""" value=""" & GUID & """ units="""" />" & vbNewLine)
        objWriter.Write("      </custom>" & vbNewLine)

        objWriter.Write("    </material>" & vbNewLine)
    End Sub

    ''' <summary>
    ''' Every field is read in its own Try, so a missing tag or a failed assignment only skips that
    ''' field, and parsing goes on with the rest. Name, description and GUID keep their previous
    ''' values when their tags are absent. In contrast, all section objects are replaced with new
    ''' ones, so earlier section data is dropped on every call.
    ''' </summary>
    Sub LoadFromC3DFile(ByRef matstring As String)
        Try
            ' If the opening tag is absent, Split returns a single element, and index 1 throws
            ' into the empty Catch.
            Name = Split(Split(matstring, "<mat_name>")(1), "</mat_name>")(0)
        Catch
        End Try
        Try
            description = Split(Split(matstring, "<mat_description>")(1), "</mat_description>")(0)
        Catch
        End Try
        Try
            GUID = Split(Split(matstring, "<mat_guid>")(1), "</mat_guid>")(0)
        Catch
        End Try

        shaders = New c3D_Material_Shaders(Me)
        'pwshader
        Dim pwshader2 As New c3D_Material_Shader_PWShader2(Me)
        Try
            pwshader2.Name = Split(Split(matstring, "<pw_name>")(1), "</pw_name>")(0)
        Catch
        End Try
        Try
            ' The tag text is assigned as read. If the property does not accept it, that failure
            ' also lands in the empty Catch, and the shader keeps its default.
            pwshader2.isNewShader = Split(Split(matstring, "<pw_isnewshader>")(1), "</pw_isnewshader>")(0)
        Catch
        End Try
        Try
            pwshader2.Path = Split(Split(matstring, "<pw_path>")(1), "</pw_path>")(0)
        Catch
        End Try
        shaders.pwshader2 = pwshader2

        'cgshader
        Dim cgshader2 As New c3D_Material_Shader_CGShader2(Me)
        Try
            cgshader2.Name = Split(Split(matstring, "<cg_name>")(1), "</cg_name>")(0)
        Catch
        End Try
        Try
            cgshader2.IgnoresColor = Split(Split(matstring, "<cg_ignorescolor>")(1), "</cg_ignorescolor>")(0)
        Catch
        End Try
        shaders.cgshader2 = cgshader2

        'swtexture
        Dim swtexture As New c3D_Material_Shader_SWTexture(Me)
        Try
            swtexture.Path = Split(Split(matstring, "<swtexture_path>")(1), "</swtexture_path>")(0)
        Catch
        End Try
        shaders.swtexture = swtexture

        'Swatchcolor
        Dim swatchcolor As New c3D_Material_SwatchColor(Me)
        'optical
        swatchcolor.SWColorSwatchOptical = New c3D_Material_SwatchColor_Optical(swatchcolor)
        ' The optical object already exists here, so each optical value below can succeed or fail
        ' independently of the RGB tag.
        Try
            swatchcolor.RGB = Split(Split(matstring, "<sc_rgb>")(1), "</sc_rgb>")(0)
        Catch
        End Try
        Try
            swatchcolor.SWColorSwatchOptical.Ambient = Split(Split(matstring, "<sc_ambient>")(1), "</sc_ambient>")(0)
        Catch
        End Try
        Try
            swatchcolor.SWColorSwatchOptical.Transparency = Split(Split(matstring, "<sc_transparency>")(1), "</sc_transparency>")(0)
        Catch
        End Try
        Try
            swatchcolor.SWColorSwatchOptical.Diffuse = Split(Split(matstring, "<sc_diffuse>")(1), "</sc_diffuse>")(0)
        Catch
        End Try
        Try
            swatchcolor.SWColorSwatchOptical.Specularity = Split(Split(matstring, "<sc_specularity>")(1), "</sc_specularity>")(0)
        Catch
        End Try
        Try
            swatchcolor.SWColorSwatchOptical.Shininess = Split(Split(matstring, "<sc_shininess>")(1), "</sc_shininess>")(0)
        Catch
        End Try
        Try
            swatchcolor.SWColorSwatchOptical.Emission = Split(Split(matstring, "<sc_emission>")(1), "</sc_emission>")(0)
        Catch
        End Try
        ' Me is required because the local variable has the same name as the field. Without it,
        ' the local would be assigned to itself, and the field would keep its old value.
        Me.swatchcolor = swatchcolor

        'XHatch
        Dim xhatch As New c3D_Material_XHatch(Me)
        Try
            xhatch.Name = Split(Split(matstring, "<xh_name>")(1), "</xh_name>")(0)
        Catch
        End Try
        Try
            xhatch.Scale = Split(Split(matstring, "<xh_scale>")(1), "</xh_scale>")(0)
        Catch
        End Try
        Try
            xhatch.Angle = Split(Split(matstring, "<xh_angle>")(1), "</xh_angle>")(0)
        Catch
        End Try
        ' As with the swatch color, Me targets the field rather than the local crosshatch of the
        ' same name.
        Me.xhatch = xhatch

        Dim physicalproperties As New c3D_Material_PhysicalProperties
        Try
            ' The property object is created before the split inside the Try. A missing tag
            ' therefore still leaves a non-Nothing property holding its default value.
            physicalproperties.EX = New c3D_Material_PhysicalProperty
            physicalproperties.EX.value = Split(Split(matstring, "<pp_ex>")(1), "</pp_ex>")(0)
        Catch ex As Exception
        End Try
        Try
            physicalproperties.NUXY = New c3D_Material_PhysicalProperty
            physicalproperties.NUXY.value = Split(Split(matstring, "<pp_nuxy>")(1), "</pp_nuxy>")(0)
        Catch ex As Exception
        End Try
        Try
            physicalproperties.GXY = New c3D_Material_PhysicalProperty
            physicalproperties.GXY.value = Split(Split(matstring, "<pp_gxy>")(1), "</pp_gxy>")(0)
        Catch ex As Exception
        End Try
        Try
            physicalproperties.ALPX = New c3D_Material_PhysicalProperty
            physicalproperties.ALPX.value = Split(Split(matstring, "<pp_alpx>")(1), "</pp_alpx>")(0)
        Catch ex As Exception
        End Try
        Try
            physicalproperties.DENS = New c3D_Material_PhysicalProperty
            physicalproperties.DENS.value = Split(Split(matstring, "<pp_dens>")(1), "</pp_dens>")(0)
        Catch ex As Exception
        End Try
        Try
            physicalproperties.KX = New c3D_Material_PhysicalProperty
            physicalproperties.KX.value = Split(Split(matstring, "<pp_kx>")(1), "</pp_kx>")(0)
        Catch ex As Exception
        End Try
        Try
            physicalproperties.C = New c3D_Material_PhysicalProperty
            physicalproperties.C.value = Split(Split(matstring, "<pp_c>")(1), "</pp_c>")(0)
        Catch ex As Exception
        End Try
        Try
            physicalproperties.SIGXT = New c3D_Material_PhysicalProperty
            physicalproperties.SIGXT.value = Split(Split(matstring, "<pp_sigxt>")(1), "</pp_sigxt>")(0)
        Catch ex As Exception
        End Try
        Try
            physicalproperties.SIGYLD = New c3D_Material_PhysicalProperty
            physicalproperties.SIGYLD.value = Split(Split(matstring, "<pp_sigyld>")(1), "</pp_sigyld>")(0)
        Catch ex As Exception
        End Try
        Try
            physicalproperties.RK = New c3D_Material_PhysicalProperty
            physicalproperties.RK.value = Split(Split(matstring, "<pp_rk>")(1), "</pp_rk>")(0)
        Catch ex As Exception
        End Try
        ' The whole physical-properties object is replaced even when none of its tags were found.
        Me.physicalproperties = physicalproperties
    End Sub

End Class
