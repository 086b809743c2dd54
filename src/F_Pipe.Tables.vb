' Fills two grids on a Windows Forms form with the structures and pipes of the Civil 3D pipe
' network chosen in cmbNetwork, and refills the part-size combos when a pipe or structure family
' is chosen. Choosing a network opens one transaction, passes the network's parts list to
' SelectPartFamily for the pipe and structure style combos, then walks every structure and every
' pipe. Each row gets object ids, names, formatted coordinates, elevations and derived depths,
' while tsProgress advances. The family handlers read pipeFamile and structFamile at the combo's
' selected index, so those arrays must line up item for item with cmbPipeStyle and
' cmbStructureStyle. They fill pipeType and structType in the same order as the items they add to
' the size combos.
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.Interop
Imports Autodesk.AutoCAD.Interop.Common
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.DatabaseServices.Filters
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Windows

Imports Autodesk.Civil
Imports Autodesk.Civil.DatabaseServices
Imports Autodesk.Civil.DatabaseServices.Styles
Imports Autodesk.Civil.ApplicationServices

Partial Public Class F_Pipe
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Rebuilds both grids from scratch for the selected network, so the selection position in
    ''' cmbNetwork must match the order returned by GetPipeNetworkIds.
    ''' </summary>
    Private Sub cmbNetwork_SelectedIndexChanged_1(sender As Object, e As EventArgs) Handles cmbNetwork.SelectedIndexChanged
        Dim db As Database = Application.DocumentManager.MdiActiveDocument.Database

        Using tr As Transaction = db.TransactionManager.StartTransaction
            Dim civDoc As CivilDocument = CivilApplication.ActiveDocument

            Dim pipeNetworkIdCol As ObjectIdCollection = civDoc.GetPipeNetworkIds()
            ' The combo index is used directly as a position in the network id collection.
            Dim pipeNetworkId As ObjectId = pipeNetworkIdCol(cmbNetwork.SelectedIndex)
            Dim pipeNetwork As Network = TryCast(tr.GetObject(pipeNetworkId, OpenMode.ForRead), Network)
            Dim PL As PartsList
            ' Parts-list loading is wrapped so that a failure here still lets the grids fill. The
            ' style combos then keep whatever SelectPartFamily last put in them.
            Try
                PL = tr.GetObject(pipeNetwork.PartsListId, OpenMode.ForRead, False, True)
                SelectPartFamily(PL.ObjectId, DomainType.Pipe, cmbPipeStyle, "pipe")
                SelectPartFamily(PL.ObjectId, DomainType.Structure, cmbStructureStyle, "struct")
            Catch ex As System.Exception

            End Try

            Dim pipeIdCollection As ObjectIdCollection = pipeNetwork.GetPipeIds
            Dim structureIdCollection As ObjectIdCollection = pipeNetwork.GetStructureIds

            lblStatus.Text = "Выбрана сеть - " & pipeNetwork.Name &
                ", содержит труб - " & pipeIdCollection.Count &
                " и колодцев - " & structureIdCollection.Count

            tsProgress.Visible = True
            tsProgress.Value = 0
            ' The loop below sets Value to the row index, so the bar stops one short of Maximum
            ' after the last structure.
            tsProgress.Maximum = structureIdCollection.Count

            grdStruct.Rows.Clear()

            ' The grid was just cleared and rows are added in order, so row i always belongs to
            ' structure i.
            For i As Integer = 0 To structureIdCollection.Count - 1
                Dim acStru As [Structure] = tr.GetObject(structureIdCollection(i), OpenMode.ForRead, False, True)
                grdStruct.Rows.Add()
                grdStruct.Rows(i).HeaderCell.Value = Str(i + 1)

                ' Keeps the structure's ObjectId and profile-view part id in the row next to the
                ' displayed values.
                grdStruct.Item(colSIDS.Index, i).Value = acStru.ObjectId
                grdStruct.Item(cProfIDS.Index, i).Value = acStru.ProfileViewPartId
                grdStruct.Item(colSName.Index, i).Value = acStru.Name
                grdStruct.Item(colSPrim.Index, i).Value = acStru.Description
                grdStruct.Item(colSFamile.Index, i).Value = acStru.PartSubType
                ' Both properties share one Try, so if PartSizeName throws, the adjustment cell is
                ' left empty too.
                Try
                    grdStruct.Item(colSTip.Index, i).Value = acStru.PartSizeName & " - " & acStru.PartDescription
                    grdStruct.Item(colSAdj.Index, i).Value = FormatNumber(acStru.SurfaceAdjustmentValue, 4, TriState.UseDefault, TriState.UseDefault, TriState.False)
                Catch ex As System.Exception

                End Try

                grdStruct.Item(colSSurf.Index, i).Value = acStru.RefSurfaceName
                grdStruct.Item(colSAligm.Index, i).Value = acStru.RefAlignmentName
                grdStruct.Item(colSSize.Index, i).Value = acStru.InnerDiameterOrWidth
                grdStruct.Item(colSStyle.Index, i).Tag = acStru.PlotStyleNameId
                grdStruct.Item(colSStyle.Index, i).Value = acStru.StyleName

                ' The last FormatNumber argument turns digit grouping off. Cells such as depth and
                ' length must convert back to numbers in the arithmetic further down.
                grdStruct.Item(colSX.Index, i).Value = FormatNumber(acStru.Position(0), 4, TriState.UseDefault, TriState.UseDefault, TriState.False)
                grdStruct.Item(colSY.Index, i).Value = FormatNumber(acStru.Position(1), 4, TriState.UseDefault, TriState.UseDefault, TriState.False)
                grdStruct.Item(colSZ.Index, i).Value = FormatNumber(acStru.Position(2), 4, TriState.UseDefault, TriState.UseDefault, TriState.False)
                ' Converts the rotation from radians to whole degrees, for example 1.5708 rad
                ' gives 90.
                grdStruct.Item(colSRotation.Index, i).Value = FormatNumber(180 * acStru.Rotation / Math.PI, 0, TriState.UseDefault, TriState.UseDefault, TriState.UseDefault)

                ' Only the station is shown and the offset is discarded. If the alignment cast
                ' gives Nothing, or StationOffset throws for a point it cannot project, the cell
                ' is set to an empty string.
                If acStru.RefAlignmentId <> ObjectId.Null Then
                    Dim acAlignment As Alignment = Nothing
                    acAlignment = TryCast(tr.GetObject(acStru.RefAlignmentId, OpenMode.ForRead), Alignment)
                    Dim startStation As Double = 0.0
                    Dim startOffset As Double = 0.0
                    Try
                        acAlignment.StationOffset(acStru.Position(0), acStru.Position(1), startStation, startOffset)
                        grdStruct.Item(colPK.Index, i).Value = startStation
                    Catch ex As System.Exception
                        grdStruct.Item(colPK.Index, i).Value = ""
                    End Try
                End If

                Try
                    ' If PipeLowestBottomDepth throws, this cell stays empty. The working-depth
                    ' step below then fails and writes "error".
                    grdStruct.Item(colGlubina.Index, i).Value = FormatNumber(acStru.PipeLowestBottomDepth, 2, TriState.UseDefault, TriState.UseDefault, TriState.False)
                Catch ex As System.Exception

                End Try

                grdStruct.Item(colSOtstoyn.Index, i).Value = FormatNumber(acStru.SumpDepth, 2, TriState.UseDefault, TriState.UseDefault, TriState.False)
                grdStruct.Item(colPipeCount.Index, i).Value = acStru.ConnectedPipesCount

                ' Per-structure accumulators: pdiam lists the connected diameters, maxD keeps the
                ' largest one, and maxH and minH track the elevation range of the pipe ends at
                ' this structure.
                Dim pdiam As String = ""
                Dim pd As Double
                Dim maxH As Double = Double.MinValue
                Dim minH As Double = Double.MaxValue
                Dim maxD As Decimal = 0.0
                Dim wX As Double = acStru.Position.X
                Dim wY As Double = acStru.Position.Y
                Dim hLast As Double

                ' For each connected pipe the diameter comes from PipeDiametr and is appended with
                ' "мм". For example, pipes of 200 and 300 give "200мм, 300мм".
                For spc As Integer = 0 To acStru.ConnectedPipesCount - 1
                    Dim acPipeId As ObjectId = acStru.ConnectedPipe(spc)
                    pd = PipeDiametr(acPipeId)
                    If pdiam = "" Then
                        pdiam = pd & "мм"
                    Else
                        pdiam = pdiam & ", " & pd & "мм"
                    End If
                    If PipeDiametr(acPipeId) > maxD Then
                        maxD = PipeDiametr(acPipeId)
                    End If

                    Dim x0 As Double = PipeStartX(acPipeId)
                    Dim y0 As Double = PipeStartY(acPipeId)
                    Dim z0 As Double = PipeStartZ(acPipeId)
                    Dim x1 As Double = PipeEndX(acPipeId)
                    Dim y1 As Double = PipeEndY(acPipeId)
                    Dim z1 As Double = PipeEndZ(acPipeId)

                    ' Squared plan distances from the structure's insertion point to each pipe
                    ' end. The comparison only needs their order, so no square root is taken. On a
                    ' tie, the start point is used.
                    Dim d1 As Double = (x0 - wX) ^ 2 + (y0 - wY) ^ 2
                    Dim d2 As Double = (x1 - wX) ^ 2 + (y1 - wY) ^ 2

                    If d1 <= d2 Then
                        hLast = z0
                    Else
                        hLast = z1
                    End If

                    ' The drop across the structure is the spread between the highest and lowest
                    ' connecting end elevations.
                    If hLast > maxH Then
                        maxH = hLast
                    End If
                    If hLast < minH Then
                        minH = hLast
                    End If

                Next
                Try
                    ' Converts the depth cell from metres to millimetres, subtracts 350, the
                    ' largest connected diameter and 100, then converts back to metres. Example:
                    ' depth "2.50" with a 300 pipe gives (2500 − 350 − 300 − 100) / 1000 = 1.75.
                    ' An empty or non-numeric depth cell raises, so "error" is shown instead.
                    grdStruct.Item(colSRab.Index, i).Value = Math.Round((grdStruct.Item(colGlubina.Index, i).Value * 1000 - 350 - maxD - 100) / 1000, 2)
                Catch ex As System.Exception

                    grdStruct.Item(colSRab.Index, i).Value = "error"
                End Try

                ' With no connected pipes, maxH and minH still hold Double.MinValue and
                ' Double.MaxValue, so the drop is taken only when pipes exist.
                Dim sPerepad As Double = 0
                If acStru.ConnectedPipesCount > 0 Then
                    sPerepad = Math.Abs(maxH - minH)
                End If


                ' pdiam is non-empty exactly when at least one pipe is connected. The count cell
                ' then reads, for example, "2 диаметры труб 200мм, 300мм", and the drop is written
                ' with three decimals.
                If pdiam <> "" Then
                    grdStruct.Item(colPipeCount.Index, i).Value = grdStruct.Item(colPipeCount.Index, i).Value & " диаметры труб " & pdiam
                    grdStruct.Item(colSPerepad.Index, i).Value = sPerepad.ToString("0.000")
                End If

                tsProgress.Value = i
            Next

            grdPipe.Rows.Clear()

            ' Index 0 sums the 2D lengths and index 1 the 3D lengths. Both are summed from the
            ' formatted cell strings, so each pipe adds its 4-decimal rounded value, stored at
            ' Single precision.
            Dim totalLength(1) As Single
            totalLength(0) = 0
            totalLength(1) = 0

            tsProgress.Value = 0
            ' Math.Max keeps Maximum at zero for a network with no pipes, and Value = i never
            ' passes Count − 1.
            tsProgress.Maximum = Math.Max(pipeIdCollection.Count - 1, 0)
            For i As Integer = 0 To pipeIdCollection.Count - 1
                Dim acPipe As Pipe = tr.GetObject(pipeIdCollection(i), OpenMode.ForRead, False, True)

                grdPipe.Rows.Add()
                grdPipe.Rows(i).HeaderCell.Value = Str(i + 1)
                grdPipe.Item(colPIds.Index, i).Value = acPipe.ObjectId
                grdPipe.Item(pProfIDS.Index, i).Value = acPipe.ProfileViewPartId
                grdPipe.Item(colPName.Index, i).Value = acPipe.Name
                grdPipe.Item(colPPrim.Index, i).Value = acPipe.Description
                ' The inner diameter is multiplied by 1000 for display. Slope times 1000 below
                ' turns, for example, 0.005 into 5.
                grdPipe.Item(colPDiam.Index, i).Value = FormatNumber(acPipe.InnerDiameterOrWidth * 1000, 4, TriState.UseDefault, TriState.UseDefault, TriState.False)
                grdPipe.Item(colPStenka.Index, i).Value = FormatNumber(acPipe.WallThickness, 4, TriState.UseDefault, TriState.UseDefault, TriState.False)
                Try
                    grdPipe.Item(colPFamily.Index, i).Value = acPipe.PartSubType
                Catch ex As System.Exception

                End Try
                Try
                    grdPipe.Item(colPTip.Index, i).Value = acPipe.PartSizeName
                Catch ex As System.Exception

                End Try
                grdPipe.Item(colPSurf.Index, i).Tag = acPipe.RefSurfaceId
                grdPipe.Item(colPSurf.Index, i).Value = acPipe.RefSurfaceName
                grdPipe.Item(colPAligm.Index, i).Value = acPipe.RefAlignmentName
                grdPipe.Item(colPstyle.Index, i).Value = acPipe.StyleName

                grdPipe.Item(colPUkon.Index, i).Value = FormatNumber(acPipe.Slope * 1000, 4, TriState.UseDefault, TriState.UseDefault, TriState.False)

                ' The Tag holds the start structure id even when the pipe is unconnected. The
                ' description is only read when the id differs from the default ObjectId.
                grdPipe.Item(colSurN.Index, i).Tag = acPipe.StartStructureId
                If acPipe.StartStructureId <> Nothing Then
                    Dim acStru As [Structure] = tr.GetObject(acPipe.StartStructureId, OpenMode.ForRead, False, True)
                    grdPipe.Item(colSurN.Index, i).Value = acStru.Description
                End If
                grdPipe.Item(colXN.Index, i).Value = FormatNumber(acPipe.StartPoint(0), 4, TriState.UseDefault, TriState.UseDefault, TriState.False)
                grdPipe.Item(colYN.Index, i).Value = FormatNumber(acPipe.StartPoint(1), 4, TriState.UseDefault, TriState.UseDefault, TriState.False)
                ' Bottom elevation at the start is the centreline Z minus half the inner diameter
                ' minus the wall thickness. Example: 100.50 − 0.15 − 0.02 = 100.33.
                grdPipe.Item(colPOtmN.Index, i).Value = FormatNumber(acPipe.StartPoint(2) - acPipe.InnerDiameterOrWidth / 2 - acPipe.WallThickness, 4, TriState.UseDefault, TriState.UseDefault, TriState.False)

                If acPipe.EndStructureId <> Nothing Then
                    Dim acStru As [Structure] = tr.GetObject(acPipe.EndStructureId, OpenMode.ForRead, False, True)
                    grdPipe.Item(colSurK.Index, i).Value = acStru.Description
                End If
                grdPipe.Item(colXK.Index, i).Value = FormatNumber(acPipe.EndPoint(0), 4, TriState.UseDefault, TriState.UseDefault, TriState.False)
                grdPipe.Item(colYK.Index, i).Value = FormatNumber(acPipe.EndPoint(1), 4, TriState.UseDefault, TriState.UseDefault, TriState.False)
                grdPipe.Item(colPOtmK.Index, i).Value = FormatNumber(acPipe.EndPoint(2) - acPipe.InnerDiameterOrWidth / 2 - acPipe.WallThickness, 4, TriState.UseDefault, TriState.UseDefault, TriState.False)


                ' Plan length uses only X and Y, for example dx 30 and dy 40 give 50. The 3D
                ' length below also includes the Z difference.
                grdPipe.Item(colPDlina2.Index, i).Value = FormatNumber((
                                ((acPipe.StartPoint(0) - acPipe.EndPoint(0)) ^ 2 + (acPipe.StartPoint(1) - acPipe.EndPoint(1)) ^ 2) ^ 0.5
                                ), 4, TriState.UseDefault, TriState.UseDefault, TriState.False)
                ' Adds the formatted cell string, which VB converts back to a number for the sum.
                totalLength(0) = totalLength(0) + grdPipe.Item(colPDlina2.Index, i).Value
                grdPipe.Item(colDlina3.Index, i).Value = FormatNumber((
                                ((acPipe.StartPoint(0) - acPipe.EndPoint(0)) ^ 2 + (acPipe.StartPoint(1) - acPipe.EndPoint(1)) ^ 2 + (acPipe.StartPoint(2) - acPipe.EndPoint(2)) ^ 2) ^ 0.5
                                ), 4, TriState.UseDefault, TriState.UseDefault, TriState.False)
                totalLength(1) = totalLength(1) + grdPipe.Item(colDlina3.Index, i).Value


                ' Surface elevations at both pipe ends are looked up only when the pipe references
                ' a surface.
                If acPipe.RefSurfaceId <> Nothing Then
                    Dim acSurface As Autodesk.Civil.DatabaseServices.Surface = tr.GetObject(acPipe.RefSurfaceId, OpenMode.ForRead, False, True)

                    If acPipe.RefSurfaceName <> "" Then
                        Try
                            ' If FindElevationAtXY throws, for example at a point off the surface,
                            ' the surface's mean elevation is shown instead.
                            grdPipe.Item(colPSurfN.Index, i).Value = FormatNumber(acSurface.FindElevationAtXY(acPipe.StartPoint(0), acPipe.StartPoint(1)), 4, TriState.UseDefault, TriState.UseDefault, TriState.False)
                        Catch ex As System.Exception
                            Dim acGeneralSurfaceProperties As GeneralSurfaceProperties = acSurface.GetGeneralProperties
                            grdPipe.Item(colPSurfN.Index, i).Value = FormatNumber(acGeneralSurfaceProperties.MeanElevation, 4, TriState.UseDefault, TriState.UseDefault, TriState.False)
                        End Try

                        Try
                            grdPipe.Item(colPSurfK.Index, i).Value = FormatNumber(acSurface.FindElevationAtXY(acPipe.EndPoint(0), acPipe.EndPoint(1)), 4, TriState.UseDefault, TriState.UseDefault, TriState.False)
                        Catch ex As System.Exception
                            Dim acGeneralSurfaceProperties As GeneralSurfaceProperties = acSurface.GetGeneralProperties
                            grdPipe.Item(colPSurfK.Index, i).Value = FormatNumber(acGeneralSurfaceProperties.MeanElevation, 4, TriState.UseDefault, TriState.UseDefault, TriState.False)
                        End Try
                    End If
                    ' Cover depth at each end is the surface elevation minus the bottom elevation.
                    ' Both operands come from the formatted cell strings written above.
                    grdPipe.Item(colDethN.Index, i).Value = grdPipe.Item(colPSurfN.Index, i).Value - grdPipe.Item(colPOtmN.Index, i).Value
                    grdPipe.Item(colDethK.Index, i).Value = grdPipe.Item(colPSurfK.Index, i).Value - grdPipe.Item(colPOtmK.Index, i).Value
                End If

                tsProgress.Value = i

            Next

            ' Appends the two length totals to the network summary, rounded to two decimals with
            ' default grouping.
            lblStatus.Text = lblStatus.Text & ". 2D длина " & FormatNumber(totalLength(0), 2, TriState.UseDefault, TriState.UseDefault, TriState.UseDefault) & ", 3D длина " & FormatNumber(totalLength(1), 2, TriState.UseDefault, TriState.UseDefault, TriState.UseDefault)

            ' Committing here ends the transaction normally, although every object in it was
            ' opened only for read.
            tr.Commit()
            tsProgress.Visible = False
        End Using

    End Sub

    ''' <summary>
    ''' Lists every part size of the chosen pipe family in cmbPipeSize. pipeType(i) receives the
    ''' ObjectId of the size shown at combo position i. A family with no sizes gives ReDim an upper
    ''' bound of −1, which makes an empty array.
    ''' </summary>
    Private Sub cmbPipeStyle_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbPipeStyle.SelectedIndexChanged
        Dim db As Database = Application.DocumentManager.MdiActiveDocument.Database
        Using tr As Transaction = db.TransactionManager.StartTransaction

            cmbPipeSize.Items.Clear()

            Dim PartFamile As PartFamily = tr.GetObject(pipeFamile(cmbPipeStyle.SelectedIndex), OpenMode.ForRead)
            ReDim pipeType(PartFamile.PartSizeCount - 1)
            For acSize As Integer = 0 To PartFamile.PartSizeCount - 1
                Dim partSize As PartSize = tr.GetObject(PartFamile.Item(acSize), OpenMode.ForRead)
                cmbPipeSize.Items.Add(partSize.Name)
                pipeType(acSize) = partSize.ObjectId
            Next

        End Using
    End Sub

    ''' <summary>
    ''' Does the same for structures: cmbStructSize gets the size names of the chosen family, and
    ''' structType holds their ObjectIds in the same order.
    ''' </summary>
    Private Sub cmbStructureStyle_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbStructureStyle.SelectedIndexChanged
        Dim db As Database = Application.DocumentManager.MdiActiveDocument.Database
        Using tr As Transaction = db.TransactionManager.StartTransaction

            cmbStructSize.Items.Clear()

            Dim PartFamile As PartFamily = tr.GetObject(structFamile(cmbStructureStyle.SelectedIndex), OpenMode.ForRead)
            ReDim structType(PartFamile.PartSizeCount - 1)
            For acSize As Integer = 0 To PartFamile.PartSizeCount - 1
                Dim partSize As PartSize = tr.GetObject(PartFamile.Item(acSize), OpenMode.ForRead)
                cmbStructSize.Items.Add(partSize.Name)
                structType(acSize) = partSize.ObjectId
            Next

        End Using
    End Sub

End Class
