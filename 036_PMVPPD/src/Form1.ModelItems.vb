' Holds the data model behind the form's tree: a TSD item owns dictionaries of groups and zones, a
' group points back to its TSD and holds its own zones, and a zone carries a guid, a factor and an
' export flag. Each TreeItem node keeps a reference to its model item, so a node leads back to its
' data, and Type tells callers which kind an item is.
Imports System.ComponentModel
Imports EDSL.Controls.Tree
Imports EDSL.Controls.Tree.NodeControls
Imports SpreadsheetLight
Imports System.Drawing.Drawing2D
Imports System.Xml.Serialization
Imports System.Text.RegularExpressions

Partial Public Class Form1
	Inherits System.Windows.Forms.Form

	Public Enum ModelItemType
		TSD
		Group
		Zone
	End Enum

	Public Class ModelItem
		Public name As String
		''' <summary>
		''' A plain ModelItem reports TSD here, so only subclasses that override this report another
		''' kind.
		''' </summary>
		Public Overridable ReadOnly Property Type As ModelItemType
			Get
				Return ModelItemType.TSD
			End Get
		End Property
	End Class

	Public Class TSDItem
		Inherits ModelItem
		Public node As TreeItem
		Public node2 As TreeItem
		Public groups As New Dictionary(Of String, GroupItem)
		Public zones As New Dictionary(Of String, ZoneItem)

		Public Overrides ReadOnly Property Type As ModelItemType
			Get
				Return ModelItemType.TSD
			End Get
		End Property
	End Class

	Public Class GroupItem
		Inherits ModelItem
		Public node As TreeItem
		Public tsd As TSDItem
		Public zones As New Dictionary(Of String, ZoneItem)

		Public Overrides ReadOnly Property Type As ModelItemType
			Get
				Return ModelItemType.Group
			End Get
		End Property
	End Class

	Public Class ZoneItem
		Inherits ModelItem
		Public guid As String
		''' <summary>
		''' These back-links are kept out of XML output, so a serialized zone holds only its own
		''' fields.
		''' </summary>
		<XmlIgnore>
		Public tsd As TSDItem
		<XmlIgnore>
		Public groups As New Dictionary(Of String, GroupItem)
		Public factor As Integer = 1
		Public export As Boolean
		<XmlIgnore>
		Public Overrides ReadOnly Property Type As ModelItemType
			Get
				Return ModelItemType.Zone
			End Get
		End Property
	End Class

	Public Class TreeItem
		Inherits Node
		''' <summary>
		''' Links the displayed node to the model item it stands for.
		''' </summary>
		Public ModelItem As ModelItem
		Public Sub New(name As String, img As Image, item As ModelItem)
			Me.Text = name
			Me.Image = img
			Me.ModelItem = item
		End Sub
	End Class


End Class
