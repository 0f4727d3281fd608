Imports System.Xml

''' <summary>
''' The group tree beside the parameter grid, filled from Group.XML (Group_PXR.XML in PXR mode).
''' Each element under the root is a node: its Name attribute is the text, and its Block
''' attribute, the block code that SelectGridData filters on, is the node's Tag. Child elements
''' are child nodes.
''' </summary>
Public Class GroupTreeView
    Inherits TreeView

    Public Sub New(ByVal xmlDocument As XmlDocument)
        If xmlDocument.DocumentElement IsNot Nothing Then
            AddNodes(Nodes, xmlDocument.DocumentElement)
        End If
    End Sub

    Private Sub AddNodes(ByVal parentNodes As TreeNodeCollection, ByVal parentElement As XmlElement)
        For Each child As XmlNode In parentElement.ChildNodes
            Dim element As XmlElement = TryCast(child, XmlElement)
            If element IsNot Nothing Then
                Dim node As TreeNode = parentNodes.Add(element.GetAttribute("Name"))
                node.Tag = element.GetAttribute("Block")
                AddNodes(node.Nodes, element)
            End If
        Next
    End Sub
End Class
