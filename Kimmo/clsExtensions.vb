Imports System.Runtime.CompilerServices

' Extension methods the pages call on FineUI controls.
Public Module clsExtensions

    ' Sets the target frame of the given nodes and their children.
    <Extension>
    Public Sub LinkTarget(ByVal tree As FineUI.Tree, ByVal nodes As FineUI.TreeNodeCollection, ByVal target As String)
        For Each node In clsFineUI.TreeView.AllNodes(nodes)
            node.Target = target
        Next
    End Sub

    ' Saves the uploaded file under ~/folder/ and returns its path ("~/folder/name").
    <Extension>
    Public Function Save(ByVal upload As FineUI.FileUpload, ByVal folder As String) As String
        Dim name = upload.PostedFile.FileName.Replace("\", "/")
        Dim path = "~/" & folder & "/" & name.Substring(name.LastIndexOf("/"c) + 1)
        WebSite.Directory_Create(folder)
        upload.PostedFile.SaveAs(WebSite.MapPath(path))
        Return path
    End Function

End Module
