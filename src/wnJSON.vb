''' <summary>
''' Scans a string one character at a time and writes each character to debug output. On every "{"
''' it hands the rest of the string, starting at that brace, to a single wnJSON_Object. That object
''' passes the remainder at each position other than "[" and "," to a single wnJSON_Attribute, which
''' walks and prints it again. ParseJSON returns Nothing when the input has no "{", including when
''' it is empty.
''' </summary>
Public Class wnJSON

    Public Function ParseJSON(ByVal jsonstring As String) As wnJSON_Object
        Dim jsonObject As wnJSON_Object = Nothing
        Dim i As Integer
        Dim length As Integer = jsonstring.Length - 1
        For i = 0 To length
            Debug.Print(jsonstring(i))
            Select Case jsonstring(i)
                Case "{"c
                    If jsonObject Is Nothing Then jsonObject = New wnJSON_Object
                    ' Mid is one-based, so i + 1 starts the remainder at the brace itself: for
                    ' "{a}" at i = 0 it passes the whole string.
                    jsonObject.LoadFromJSON(Mid(jsonstring, i + 1))
                Case "["c
                Case ":"c
                Case ","c
            End Select
        Next
        Return jsonObject
    End Function

End Class

Public Class wnJSON_Object
    Public Attributes() As wnJSON_Attribute

    Public Sub LoadFromJSON(ByVal jsonstring As String)
        Debug.Print(jsonstring)
        Dim i As Integer
        Dim attribute As wnJSON_Attribute
        Dim length As Integer = jsonstring.Length - 1
        For i = 0 To length
            Debug.Print(jsonstring(i))
            Select Case jsonstring(i)
                Case "["c
                    Continue For
                Case ","c
                    Continue For
            End Select
            ' One attribute instance is created once, kept in Attributes, and reused for every
            ' later position.
            If attribute Is Nothing Then
                attribute = New wnJSON_Attribute
                Attributes = {attribute}
            End If
            ' Each call gets a shorter remainder, so "ab" sends "ab" and then "b".
            attribute.LoadFromJSON(Mid(jsonstring, i + 1))
        Next
    End Sub

End Class

Public Class wnJSON_Attribute
    Public Name As String
    Public Value As String

    Public Sub LoadFromJSON(ByVal jsonstring As String)
        Dim length As Integer = jsonstring.Length - 1
        For i As Integer = 0 To length
            Debug.Print(jsonstring(i))
            Select Case jsonstring(i)
                Case "{"c
                Case "["c
                Case ":"c
                Case ","c
            End Select
        Next
    End Sub

End Class
