' Fills the form's selection lists from the active Civil 3D drawing: pipe networks, surfaces,
' alignments, pipe and structure styles, and the part families of a parts list. Each group is read
' in its own read-only transaction, and the object ids are kept in arrays that run parallel to the
' combo items, so a combo's SelectedIndex picks the matching id. The shared field X holds the
' saved network index in the refresh handler and serves as a write counter in SelectPartFamily, so
' each method overwrites it.
Imports System.Data.OleDb
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.Civil.ApplicationServices
Imports Autodesk.Civil.DatabaseServices
Imports System.Data.SqlClient

Partial Public Class F_Pipe
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Sets the non-public DoubleBuffered property through reflection, since it cannot be set from
    ''' outside the control; this reduces flicker when the grids repaint.
    ''' </summary>
    Public Shared Sub SetDoubleBuffered(ByVal control As Control)
        GetType(Control).InvokeMember("DoubleBuffered", System.Reflection.BindingFlags.Instance Or System.Reflection.BindingFlags.NonPublic Or System.Reflection.BindingFlags.SetProperty, Nothing, control, New Object() {True})

    End Sub

    ''' <summary>
    ''' Runs on a tsUpdate click and rebuilds every list from the drawing, so it can be repeated to
    ''' pick up changes.
    ''' </summary>
    Private Sub F_Pipe_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles tsUpdate.Click
        SetDoubleBuffered(grdPipe)
        SetDoubleBuffered(grdStruct)

        lblStatus.Text = "" : cmbPView.SelectedIndex = 0
        ' Clearing the items resets the selection, so the current network index is saved first and
        ' reapplied at the end.
        X = Me.cmbNetwork.SelectedIndex
        Me.cmbNetwork.Items.Clear()


        Dim db As Autodesk.AutoCAD.DatabaseServices.Database = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database

        ' Objects are only read, so the transaction is disposed without a commit.
        Using tr As Transaction = db.TransactionManager.StartTransaction


            Dim doc As Autodesk.Civil.ApplicationServices.CivilDocument = CivilApplication.ActiveDocument


            For Each networkId As ObjectId In doc.GetPipeNetworkIds()
                Dim pipeNet As Network = tr.GetObject(networkId, OpenMode.ForRead)
                Me.cmbNetwork.Items.Add(pipeNet.Name)
            Next

        End Using


        Me.cmbSurfase.Items.Clear()
        Using tr As Transaction = db.TransactionManager.StartTransaction


            Dim doc As Autodesk.Civil.ApplicationServices.CivilDocument = CivilApplication.ActiveDocument

            ' Sized to the surface count; with no surfaces the range 0 To -1 gives an empty array.
            ReDim surfCol(0 To doc.GetSurfaceIds().Count - 1)
            For Each srfId As ObjectId In doc.GetSurfaceIds()
                Dim srf As Autodesk.Civil.DatabaseServices.Surface = tr.GetObject(srfId, OpenMode.ForRead)
                Me.cmbSurfase.Items.Add(srf.Name)
                ' The item is added before Count is read, so Count - 1 is the new item's index;
                ' for the third surface, it is stored in surfCol(2), next to combo item 2.
                surfCol(Me.cmbSurfase.Items.Count - 1) = srf.ObjectId
            Next

        End Using

        Me.cmbAligment.Items.Clear()
        Me.grdAlign.Rows.Clear()

        Dim objects As New List(Of AlignmentItem)()
        Using tr As Transaction = db.TransactionManager.StartTransaction
            Dim doc As Autodesk.Civil.ApplicationServices.CivilDocument = CivilApplication.ActiveDocument
            For Each alnId As ObjectId In doc.GetAlignmentIds()
                Dim aln As Alignment = tr.GetObject(alnId, OpenMode.ForRead)
                objects.Add(New AlignmentItem() With {.Name = aln.Name, .Id = alnId})


            Next

        End Using


        ' Sorting by name keeps the combo and the grid in the same order; each grid row gets an
        ' unchecked box, the id and the name.
        For Each alg As AlignmentItem In objects.OrderBy(Function(itm) itm.Name).ToList()
            Me.cmbAligment.Items.Add(alg)
            Me.grdAlign.Rows.Add(False, alg.Id, alg.Name)

        Next

        Me.cmbPstyle.Items.Clear()

        Dim items As New List(Of CivilItem)()


        Using tr As Transaction = db.TransactionManager.StartTransaction
            Dim doc As Autodesk.Civil.ApplicationServices.CivilDocument = CivilApplication.ActiveDocument

            For Each objId As ObjectId In doc.Styles.PipeStyles
                Dim obj As Autodesk.Civil.DatabaseServices.Styles.PipeStyle = tr.GetObject(objId, OpenMode.ForRead)
                items.Add(New CivilItem() With {.Name = obj.Name, .Id = objId})
            Next

        End Using

        Dim sortedItems As List(Of CivilItem) = items.OrderBy(Function(itm) itm.Name).ToList()

        ' The array is filled in sorted order, so pStyleCol(i) is the id of cmbPstyle item i; with
        ' no styles it stays empty.
        ReDim pStyleCol(0 To sortedItems.Count - 1)
        For i As Integer = 0 To sortedItems.Count - 1
            Me.cmbPstyle.Items.Add(sortedItems(i))
            pStyleCol(i) = sortedItems(i).Id
        Next



        'Sturktura
        Me.cmbSstyle.Items.Clear()
        Dim SstyleList As New List(Of CivilItem)()


        Using tr As Transaction = db.TransactionManager.StartTransaction
            Dim doc As Autodesk.Civil.ApplicationServices.CivilDocument = CivilApplication.ActiveDocument

            For Each objId As ObjectId In doc.Styles.StructureStyles
                Dim obj As Autodesk.Civil.DatabaseServices.Styles.StructureStyle = tr.GetObject(objId, OpenMode.ForRead)
                SstyleList.Add(New CivilItem() With {.Name = obj.Name, .Id = objId})
            Next

        End Using

        Dim SsortedItems As List(Of CivilItem) = SstyleList.OrderBy(Function(itm) itm.Name).ToList()

        ' Same parallel layout as the pipe styles, with sStyleCol(i) matching cmbSstyle item i.
        ReDim sStyleCol(0 To SsortedItems.Count - 1)
        For i As Integer = 0 To SsortedItems.Count - 1
            Me.cmbSstyle.Items.Add(SsortedItems(i))
            sStyleCol(i) = SsortedItems(i).Id
        Next


        ' The saved index is reapplied only when a network had been selected (-1 means none) and
        ' the refreshed list still reaches it.
        If X = -1 OrElse X >= Me.cmbNetwork.Items.Count Then
        Else
            Me.cmbNetwork.SelectedIndex = X
        End If


    End Sub


    ''' <summary>
    ''' Lists the parts list's families for the given domain in cmb. Their ids go to pipeFamile when
    ''' tip is "pipe" and to structFamile for any other value, at the same index as the combo item.
    ''' </summary>
    Private Sub SelectPartFamily(ByVal idPartList As ObjectId, ByVal DomainType As DomainType, ByVal cmb As ComboBox, ByVal tip As String)
        Dim db As Autodesk.AutoCAD.DatabaseServices.Database = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database

        Using tr As Transaction = db.TransactionManager.StartTransaction
            Dim partlist As Autodesk.Civil.DatabaseServices.Styles.PartsList = tr.GetObject(idPartList, OpenMode.ForRead)
            Dim partFamIds As ObjectIdCollection = partlist.GetPartFamilyIdsByDomain(DomainType)
            cmb.Items.Clear()
            ' X becomes the write index here; after the loop it equals the number of families
            ' added, so the network index saved by the refresh handler is lost.
            X = 0
            If tip = "pipe" Then
                ' The array is resized before the loop so that it holds exactly one slot per
                ' family.
                ReDim pipeFamile(0 To partFamIds.Count - 1)
            Else
                ReDim structFamile(0 To partFamIds.Count - 1)
            End If

            For Each partFamilyId As ObjectId In partFamIds
                Dim partFamily As Autodesk.Civil.DatabaseServices.Styles.PartFamily = tr.GetObject(partFamilyId, OpenMode.ForRead)


                cmb.Items.Add(partFamily.Name)
                If tip = "pipe" Then
                    pipeFamile(X) = partFamily.ObjectId

                Else
                    structFamile(X) = partFamily.ObjectId
                End If

                X = X + 1
            Next

        End Using
    End Sub


End Class
