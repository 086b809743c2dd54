' Declares the controls and private state of the F_Pipe form, a designer-generated partial Windows
' Forms class. The controls are grid columns, a split container, the grdAlign grid, tool strip
' buttons, a label and a menu item. The private state is several ObjectId arrays, an integer and a
' colour for flagged rows.
Imports System.ComponentModel
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.Aec.ApplicationServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.Aec.DatabaseServices
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD.Windows

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class F_Pipe
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Friend keeps these controls reachable from anywhere in the same assembly. WithEvents means
    ''' any Handles clause naming one of them is rewired automatically each time the field is
    ''' reassigned.
    ''' </summary>
    Friend WithEvents colNX As DataGridViewTextBoxColumn
    Friend WithEvents colNY As DataGridViewTextBoxColumn
    Friend WithEvents colNDeth As DataGridViewTextBoxColumn
    Friend WithEvents SplitContainer1 As SplitContainer
    Friend WithEvents grdAlign As DataGridView
    Friend WithEvents ToolStrip2 As ToolStrip
    Friend WithEvents ToolStripButton1 As ToolStripButton
    Friend WithEvents ToolStripButton2 As ToolStripButton
    Friend WithEvents ToolStripSeparator21 As ToolStripSeparator
    Friend WithEvents ToolStripButton3 As ToolStripButton
    Friend WithEvents ToolStripButton4 As ToolStripButton
    ''' <summary>
    ''' Cells of this check box column that were never given a value hold Nothing rather than False,
    ''' so code reading them must allow for both.
    ''' </summary>
    Friend WithEvents Column1 As DataGridViewCheckBoxColumn
    Friend WithEvents Column2 As DataGridViewTextBoxColumn
    Friend WithEvents colTrassa As DataGridViewTextBoxColumn
    Friend WithEvents colNAS As DataGridViewTextBoxColumn
    Friend WithEvents lblIndex As Label
    Friend WithEvents tsDescrToName As ToolStripMenuItem
    Friend WithEvents colSIDS As DataGridViewTextBoxColumn
    Friend WithEvents cProfIDS As DataGridViewTextBoxColumn
    Friend WithEvents colSName As DataGridViewTextBoxColumn
    Friend WithEvents colSSort As DataGridViewTextBoxColumn
    Friend WithEvents colSPrim As DataGridViewTextBoxColumn
    Friend WithEvents colSFamile As DataGridViewTextBoxColumn
    Friend WithEvents colSTip As DataGridViewTextBoxColumn
    Friend WithEvents colSSurf As DataGridViewTextBoxColumn
    Friend WithEvents colSAdj As DataGridViewTextBoxColumn
    Friend WithEvents colSAligm As DataGridViewTextBoxColumn
    Friend WithEvents colPK As DataGridViewTextBoxColumn
    Friend WithEvents colSSize As DataGridViewTextBoxColumn
    Friend WithEvents colSStyle As DataGridViewTextBoxColumn
    Friend WithEvents colSX As DataGridViewTextBoxColumn
    Friend WithEvents colSY As DataGridViewTextBoxColumn
    Friend WithEvents colSZ As DataGridViewTextBoxColumn
    Friend WithEvents colGlubina As DataGridViewTextBoxColumn
    Friend WithEvents colSRab As DataGridViewTextBoxColumn
    Friend WithEvents colSOtstoyn As DataGridViewTextBoxColumn
    Friend WithEvents colSRotation As DataGridViewTextBoxColumn
    Friend WithEvents colPipeCount As DataGridViewTextBoxColumn
    Friend WithEvents colSPerepad As DataGridViewTextBoxColumn

    ''' <summary>
    ''' Each name followed by () declares a one-dimensional ObjectId array. None is sized here, so
    ''' each stays Nothing until assigned, and indexing one or reading its Length before then throws
    ''' a NullReferenceException.
    ''' </summary>
    Private pipeFamile(), structFamile() As ObjectId
    Private pipeType(), structType() As ObjectId
    Private surfCol() As ObjectId
    Private pStyleCol(), sStyleCol() As ObjectId
    Private X As Integer
    ''' <summary>
    ''' The fore colour of pipe rows whose depth could not be set.
    ''' </summary>
    Private ErrColor As Drawing.Color = Drawing.Color.Red
End Class
