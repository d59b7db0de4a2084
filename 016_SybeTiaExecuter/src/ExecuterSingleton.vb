Imports System.Runtime.CompilerServices
Imports System.Runtime.InteropServices



Imports SybeTia.Decoder

Imports SolidWorks.Interop.sldworks
Imports SybeTia.CL
Imports SybeTia.CCL
Imports SybeTia.CCfg
Imports SybeTia.SDB

''' <summary>
''' a class that help to receive the Main-Executer-Class , in member which call "ExecuterSingleton.Instance" --> member define the Main-Executer-Class
''' "ExecuterSingleton.Instance==Nothing" will cuse an Error
''' </summary>
Public NotInheritable Class ExecuterSingleton

	''' <summary>
	''' ExecuterSingleton Instance -> mCA_Exe_swApp = Instance.mPar
	''' ExecuterSingleton Instance -> WinForm = Instance.mTabSliM
	''' </summary>
	Private Shared _instance As Executer
	Public Sub New()
		MyBase.New
	End Sub
	''' <summary>
	''' ExecuterSingleton Instance -> mCA_Exe_swApp = Instance.FCb_getParent_solidWorksApplication
	''' ExecuterSingleton Instance -> WinForm = Instance.mTabSliM
	''' </summary>
	Public Shared Property instance As Executer
		Get
			' Nothing until first assigned; one value is shared by every caller.
			Return _instance
		End Get
		Set
			_instance = Value
		End Set
	End Property
End Class

Public Class SWTreeViewComp

	Public Property Id As SequentialMaskedIdentification
	Public Property IsChecked As Boolean = False
	Public Property Type As SWTreeViewCompType_e
	Public Property Name As String
	Public Property ReferenceInstance As Object
	Public Property IsNonCutlistFolderPart As Boolean = False

	Public Property Quantity As Integer = 1
	''' <summary>
	''' Default 1 makes a top-level entry's global count equal its own quantity.
	''' </summary>
	Public Property ParentGlobalQuantity As Integer = 1
	Public ReadOnly Property GlobalQuantity As Object
		Get
			' Total count across enclosing assemblies, e.g. parent global 2 times quantity 3
			' gives 6; ParentGlobalQuantity must already hold the parent's GlobalQuantity.
			Return ParentGlobalQuantity * Quantity
		End Get
	End Property
End Class

Public Class SWTreeViewNode
	Inherits SWTreeViewComp

	''' <summary>
	''' Starts empty, so a leaf has no children rather than Nothing.
	''' </summary>
	Public Property Childs As New List(Of SWTreeViewNode)
End Class
