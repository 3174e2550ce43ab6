Imports System.Collections.Generic
Imports System.Windows.Forms

Imports TorriLix

Imports QSPro7X_LD.TALNENIX

''' <summary>
''' Explicit values 0 through 3 fix each kind's integer form, so conversions to and from Integer
''' stay stable.
''' </summary>
Friend Enum XAPPHelpDescTypes
	text=0
	pdf=1
	chm=2
	other=3
End Enum
'############################ INTERFACES ##############################################
Public Interface IDGVEditor
	''' <summary>
	''' Takes an explicit row list, while the selected-rows and all-rows variants take only the grid
	''' and leave row choice to the implementer.
	''' </summary>
	Sub EditRows(ByVal CDGV As ZENVAFENDataGridView, ByVal RowsToEdit As List(Of DataGridViewRow))
	Sub EditSelectedRows(ByVal CDGV As ZENVAFENDataGridView)
	Sub EditAllRows(ByVal CDGV As ZENVAFENDataGridView)
	
	Sub DeleteRows(ByVal CDGV As ZENVAFENDataGridView, ByVal RowsToDelete As List(Of DataGridViewRow))
	Sub DeleteSelectedRows(ByVal CDGV As ZENVAFENDataGridView)
	Sub DeleteAllRows(ByVal CDGV As ZENVAFENDataGridView)
	
	Sub CreateRow(ByVal CDGV As ZENVAFENDataGridView)
	''' <summary>
	''' The three captions are set per operation: create, single edit, multiple edit.
	''' </summary>
	Property CreateRowCaption As String
	Property EditRowCaption As String
	Property EditMultipleRowsCaption As String
End Interface
