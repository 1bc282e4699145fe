' Stand-in for the SolidWorks host program (not rebuilt): it does the host's part and no more. It
' creates the SolidWorks stand-in with a block part (size in mm from the command line), loads the
' add-ins by their class as CreateObject would, shows their commands as menu items and the part's
' features and faces; choosing a node picks it in the part, which raises the selection events.
Imports SolidWorks.Interop.sldworks

Module HostProgram
    Private ReadOnly AddIns As String() = {"TelneDor.SwAddin, TelneDor", "NorveTro.SwAddin, NorveTro"}

    Sub Main(ByVal args As String())
        Dim size() As Double = {200, 150, 100}
        For i As Integer = 0 To Math.Min(args.Length, 3) - 1
            size(i) = Val(args(i))
        Next
        Dim app As New SldWorksClass()
        Dim doc As ModelDoc2 = app.NewBlockPart(size(0) / 1000, size(1) / 1000, size(2) / 1000)
        Dim cookie As Integer = 0
        For Each name As String In AddIns
            Dim addInType As Type = Type.GetType(name)
            If addInType Is Nothing Then Continue For
            cookie += 1
            CType(Activator.CreateInstance(addInType), SolidWorks.Interop.swpublished.SwAddin).ConnectToSW(app, cookie)
        Next
        Application.Run(New HostWindow(app, doc))
    End Sub
End Module

Class HostWindow
    Inherits Form

    Private ReadOnly app As SldWorksClass
    Private ReadOnly doc As ModelDoc2
    Private ReadOnly tree As New TreeView With {.Dock = DockStyle.Fill}

    Public Sub New(ByVal oApp As SldWorksClass, ByVal oDoc As ModelDoc2)
        app = oApp
        doc = oDoc
        Text = "Host"
        Size = New Size(420, 520)
        StartPosition = FormStartPosition.Manual
        Location = New Point(360, 0)
        Dim menu As New MenuStrip()
        Dim commands As New ToolStripMenuItem("MDTools")
        For Each item In app.MenuItems
            Dim menuText As String = item.MenuItem
            commands.DropDownItems.Add(menuText.Split("@"c)(0), Nothing, Sub() app.RunMenuItem(menuText))
        Next
        menu.Items.Add(commands)
        menu.Items.Add("Refresh", Nothing, Sub() ShowModel())
        Controls.Add(tree)
        Controls.Add(menu)
        MainMenuStrip = menu
        AddHandler tree.NodeMouseDoubleClick, Sub(s, e) Pick(e.Node.Tag)
        AddHandler Activated, Sub() ShowModel()
        ShowModel()
    End Sub

    ''' <summary>Lists the features, then the faces of the bodies.</summary>
    Private Sub ShowModel()
        tree.BeginUpdate()
        tree.Nodes.Clear()
        Dim features As TreeNode = tree.Nodes.Add("Features")
        Dim feat As Feature = doc.FirstFeature()
        While feat IsNot Nothing
            features.Nodes.Add(New TreeNode(feat.Name & " (" & feat.GetTypeName2() & ")") With {.Tag = feat})
            feat = feat.GetNextFeature()
        End While
        Dim faces As TreeNode = tree.Nodes.Add("Faces")
        For Each body As Body2 In CType(doc, PartDoc).GetBodies2(0, True)
            Dim face As Face2 = body.GetFirstFace()
            While face IsNot Nothing
                Dim normal As Object = face.Normal
                faces.Nodes.Add(New TreeNode(String.Format("Face normal ({0}, {1}, {2})", normal(0), normal(1), normal(2))) With {.Tag = face})
                face = face.GetNextFace()
            End While
        Next
        tree.ExpandAll()
        tree.EndUpdate()
    End Sub

    ''' <summary>A face is picked at the centre of its box, as a user's click on it.</summary>
    Private Sub Pick(ByVal obj As Object)
        If obj Is Nothing Then Exit Sub
        If TypeOf obj Is Face2 Then
            Dim box As Object = CType(obj, Face2).GetBox
            CObj(doc).HostSelect(obj, (box(0) + box(3)) / 2, (box(1) + box(4)) / 2, (box(2) + box(5)) / 2)
        Else
            CObj(doc).HostSelect(obj)
        End If
    End Sub
End Class
