Option Strict Off
Option Explicit On

Imports TBD
<Global.Microsoft.VisualBasic.ComClass(JalritecApp.ClassId, JalritecApp.InterfaceId, JalritecApp.EventsId)> _
Public Class JalritecApp
	
	'
	' COM GUIDs
	'
	'
	' These  GUIDs provide the COM identity for this class 
	' and its COM interfaces. If you change them, existing 
	' clients will no longer be able to access the class.
	'
	Public Const ClassId As String = "38BD10A8-1496-4a4b-A918-DFDA91B361A7"
	Public Const InterfaceId As String = "5DFCACF8-BB18-4a3b-AC87-93F88DE674B5"
	Public Const EventsId As String = "46078F98-121E-4c5a-84AC-EA7C02766C0F"
	
	
	Public Sub SetPointer(ByVal doc As TBDDocument)
		myTBDDoc = Nothing
		myTBDDoc = doc
	End Sub	
	
	
	Public Sub RunDrameTec(ByVal filePath As String)
		' An empty slot at index 0 is taken to mean the model has no zones, so the user is told
		' and the explorer never opens.
		If myTBDDoc.Building.GetZone(0) Is Nothing Then
			MsgBox("TBD contains no zones, cannot create Airscoops.", MsgBoxStyle.OkOnly, "DrameTec")
			Exit Sub
		End If
		
		TBDPath = filePath
		theExplorerForm = New DrameTec.frmExplorer()
		' ShowDialog holds this call open until the explorer window closes.
		theExplorerForm.ShowDialog()
		
	End Sub
	
End Class
