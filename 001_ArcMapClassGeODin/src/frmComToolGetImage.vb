' Edits the parameters of the ComToolGetImage object handed in through the form's Tag: layout
' file, scale, page number, graphics layer name, size, anchor point and offsets. On load the
' tool's values are copied into the text boxes. Each box is checked and reformatted when focus
' leaves it, and frmErrorCheck re-checks every field to enable or disable Accept. Accept looks up
' the chosen layer name in the map's basic graphics layer and asks before deleting a match, then
' writes all values back to the tool. A catalog browse dialog picks the layout file after
' registering a "glo" file type for it.
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Display
Imports System.IO

Public Class frmComToolGetImage

   ''' <summary>
   ''' Back colours for the nine anchor buttons: the selected one gets the caption colour, the rest
   ''' the plain control colour.
   ''' </summary>
   Private mClrAnchorSelected As Color
   Private mClrAnchor As Color
   ''' <summary>
   ''' Three-decimal display format, so 2.5 is shown as "2.500".
   ''' </summary>
   Private mDblFormat As String
   ''' <summary>
   ''' Taken from Me.Tag on load and written back only by Accept.
   ''' </summary>
   Private mTool As GeODinObject.ComToolGetImage
   ''' <summary>
   ''' Anchor chosen on the form; reaches the tool only when Accept succeeds.
   ''' </summary>
   Private mGraAnchorPnt As esriAnchorPointEnum
   ''' <summary>
   ''' Composite graphics layer of the tool's map, searched by layer name in Accept and in the name
   ''' box check.
   ''' </summary>
   Private mBasicGraLyrs As ICompositeGraphicsLayer2


   Private Sub dlgComToolGetImage_Load(ByVal sender As System.Object, _
                                          ByVal e As System.EventArgs) Handles MyBase.Load

      mDblFormat = "0.000"
      mClrAnchor = Color.FromKnownColor(KnownColor.Control)
      mClrAnchorSelected = Color.FromKnownColor(KnownColor.ActiveCaption)

      Try

         ' The caller must set Tag to the tool before showing the form. If the cast or any later
         ' read throws, the empty Catch skips the remaining assignments and those boxes keep their
         ' designer text.
         mTool = Me.Tag

         mBasicGraLyrs = mTool.Map.BasicGraphicsLayer

         txtQryName.Text = mTool.QryName
         txtGloFile.Text = mTool.Layout
         txtGlxScale.Text = mTool.ParamGlxScale
         txtGlxPageNo.Text = mTool.ParamGlxPageNo
         txtLyrName.Text = mTool.LyrName
         mGraAnchorPnt = mTool.ParamGraAnchorPnt
         txtGraSize.Text = mTool.ParamGraSize.ToString(mDblFormat)
         Call GraAnchorPntSet(mGraAnchorPnt)
         txtGraXOffset.Text = mTool.ParamGraXOffset.ToString(mDblFormat)
         txtGraYOffset.Text = mTool.ParamGraYOffset.ToString(mDblFormat)

      Catch ex As Exception

      End Try

      ' All seven parameter boxes share one Leave handler, which decides by the box's Name what to
      ' check.
      AddHandler txtGloFile.Leave, AddressOf txtDouble_Leave
      AddHandler txtGlxScale.Leave, AddressOf txtDouble_Leave
      AddHandler txtGlxPageNo.Leave, AddressOf txtDouble_Leave
      AddHandler txtLyrName.Leave, AddressOf txtDouble_Leave
      AddHandler txtGraSize.Leave, AddressOf txtDouble_Leave
      AddHandler txtGraXOffset.Leave, AddressOf txtDouble_Leave
      AddHandler txtGraYOffset.Leave, AddressOf txtDouble_Leave

      ' Each box's Tag carries its label text, so error messages can name the field.
      txtGloFile.Tag = labPropGloFile.Text
      txtGlxScale.Tag = labPropGlxScale.Text
      txtGlxPageNo.Tag = labPropGlxPageNo.Text
      txtLyrName.Tag = labPropLyrName.Text
      txtGraSize.Tag = labPropGraSize.Text
      txtGraXOffset.Tag = labPropGraXOffset.Text
      txtGraYOffset.Tag = labPropGraYOffset.Text

      ' Sets the initial enabled state of Accept from the loaded values.
      frmErrorCheck()

   End Sub

   Private Sub btnAccept_Click(ByVal sender As System.Object, _
                                  ByVal e As System.EventArgs) Handles btnAccept.Click

      ' Only MsgBoxResult.Ok lets the save go ahead; the Catch below sets it when the lookup
      ' throws.
      Dim iMsgBox As Microsoft.VisualBasic.MsgBoxResult
      Dim lyrGra As IGraphicsLayer

      Try

         ' does a Graphicslayer with the new name exist
         lyrGra = Nothing
         ' A lookup that throws is treated as no layer with this name, and the save proceeds.
         lyrGra = mBasicGraLyrs.FindLayer(txtLyrName.Text)
         If Not lyrGra Is Nothing Then
            iMsgBox = MsgBox(String.Format(gGeODin.GetResTerm("comToolMsg_0025002"), _
                                           vbNewLine, txtLyrName.Text), _
                             MsgBoxStyle.Exclamation + MsgBoxStyle.OkCancel + MsgBoxStyle.DefaultButton1, _
                             gGeODin.GetResTitle("", mTool.Text))
            ' OK deletes the existing layer and the save continues. Cancel leaves iMsgBox other
            ' than Ok, so the dialog stays open with focus on the name box.
            If iMsgBox = MsgBoxResult.Ok Then
               mBasicGraLyrs.DeleteLayer(txtLyrName.Text)
            Else
               txtLyrName.Focus()
            End If

         End If

      Catch ex As Exception
         iMsgBox = MsgBoxResult.Ok
      End Try

      If iMsgBox = MsgBoxResult.Ok Then

         ' Text is handed over as entered. The numeric boxes have already passed frmErrorCheck,
         ' because Accept could not be clicked otherwise.
         mTool.Layout = txtGloFile.Text
         mTool.ParamGlxScale = txtGlxScale.Text
         mTool.ParamGlxPageNo = txtGlxPageNo.Text
         mTool.LyrName = txtLyrName.Text
         mTool.ParamGraSize = txtGraSize.Text
         mTool.ParamGraAnchorPnt = mGraAnchorPnt
         mTool.ParamGraXOffset = txtGraXOffset.Text
         mTool.ParamGraYOffset = txtGraYOffset.Text

         ' ShowDialog returns OK to the caller.
         Me.DialogResult = Windows.Forms.DialogResult.OK
         Me.Close()

      End If

   End Sub

   Private Sub btnCanceln_Click(ByVal sender As Object, _
                                ByVal e As System.EventArgs) Handles btnCancel.Click

      ' mTool is left untouched, and anchor clicks held only in mGraAnchorPnt are discarded.
      Me.DialogResult = Windows.Forms.DialogResult.Cancel
      Me.Close()

   End Sub

   ''' <summary>
   ''' Resets all nine buttons to the plain colour, stores the value, then highlights the button
   ''' matching it. A value outside the nine cases is still stored, but no button is highlighted.
   ''' </summary>
   Private Sub GraAnchorPntSet(ByVal aValue As esriAnchorPointEnum)

      btnBottomLeftCorner.BackColor = mClrAnchor
      btnBottomMidPoint.BackColor = mClrAnchor
      btnBottomRightCorner.BackColor = mClrAnchor
      btnCenterPoint.BackColor = mClrAnchor
      btnLeftMidPoint.BackColor = mClrAnchor
      btnRightMidPoint.BackColor = mClrAnchor
      btnTopLeftCorner.BackColor = mClrAnchor
      btnTopMidPoint.BackColor = mClrAnchor
      btnTopRightCorner.BackColor = mClrAnchor

      mGraAnchorPnt = aValue
      Select Case mGraAnchorPnt
         Case esriAnchorPointEnum.esriBottomLeftCorner
            btnBottomLeftCorner.BackColor = mClrAnchorSelected
         Case esriAnchorPointEnum.esriBottomMidPoint
            btnBottomMidPoint.BackColor = mClrAnchorSelected
         Case esriAnchorPointEnum.esriBottomRightCorner
            btnBottomRightCorner.BackColor = mClrAnchorSelected
         Case esriAnchorPointEnum.esriCenterPoint
            btnCenterPoint.BackColor = mClrAnchorSelected
         Case esriAnchorPointEnum.esriLeftMidPoint
            btnLeftMidPoint.BackColor = mClrAnchorSelected
         Case esriAnchorPointEnum.esriRightMidPoint
            btnRightMidPoint.BackColor = mClrAnchorSelected
         Case esriAnchorPointEnum.esriTopLeftCorner
            btnTopLeftCorner.BackColor = mClrAnchorSelected
         Case esriAnchorPointEnum.esriTopMidPoint
            btnTopMidPoint.BackColor = mClrAnchorSelected
         Case esriAnchorPointEnum.esriTopRightCorner
            btnTopRightCorner.BackColor = mClrAnchorSelected
         End Select

   End Sub

   ''' <summary>
   ''' Each of the nine anchor buttons passes its own constant to GraAnchorPntSet.
   ''' </summary>
   Private Sub btnTopLeftCorner_Click(ByVal sender As Object, _
                                      ByVal e As EventArgs) _
               Handles btnTopLeftCorner.Click

      GraAnchorPntSet(esriAnchorPointEnum.esriTopLeftCorner)

   End Sub

   Private Sub btnTopMidPoint_Click(ByVal sender As Object, _
                                    ByVal e As EventArgs) _
               Handles btnTopMidPoint.Click

      GraAnchorPntSet(esriAnchorPointEnum.esriTopMidPoint)

   End Sub

   Private Sub btnTopRightCorner_Click(ByVal sender As Object, _
                                       ByVal e As EventArgs) _
               Handles btnTopRightCorner.Click

      GraAnchorPntSet(esriAnchorPointEnum.esriTopRightCorner)

   End Sub

   Private Sub btnLeftMidPoint_Click(ByVal sender As Object, _
                                     ByVal e As EventArgs) _
               Handles btnLeftMidPoint.Click

      GraAnchorPntSet(esriAnchorPointEnum.esriLeftMidPoint)

   End Sub

   Private Sub btnCenterPoint_Click(ByVal sender As Object, _
                                    ByVal e As EventArgs) _
               Handles btnCenterPoint.Click

      GraAnchorPntSet(esriAnchorPointEnum.esriCenterPoint)

   End Sub

   Private Sub btnRightMidPoint_Click(ByVal sender As Object, _
                                      ByVal e As EventArgs) _
               Handles btnRightMidPoint.Click

      GraAnchorPntSet(esriAnchorPointEnum.esriRightMidPoint)

   End Sub

   Private Sub btnBottomLeftCorner_Click(ByVal sender As Object, _
                                         ByVal e As EventArgs) _
               Handles btnBottomLeftCorner.Click

      GraAnchorPntSet(esriAnchorPointEnum.esriBottomLeftCorner)

   End Sub

   Private Sub btnBottomMidPoint_Click(ByVal sender As Object, _
                                       ByVal e As EventArgs) _
               Handles btnBottomMidPoint.Click

      GraAnchorPntSet(esriAnchorPointEnum.esriBottomMidPoint)

   End Sub

   Private Sub btnBottomRightCorner_Click(ByVal sender As Object, _
                                          ByVal e As EventArgs) _
               Handles btnBottomRightCorner.Click

      GraAnchorPntSet(esriAnchorPointEnum.esriBottomRightCorner)

   End Sub

   ''' <summary>
   ''' Handles all seven boxes, not only numeric ones. A failed check throws, and the Catch reports
   ''' the field named by the box's Tag and disables Accept. A passed check re-runs frmErrorCheck
   ''' over every field.
   ''' </summary>
   Private Sub txtDouble_Leave(ByVal sender As System.Object, _
                               ByVal e As System.EventArgs)

      Dim tTxtBox As TextBox = DirectCast(sender, TextBox)
      Dim tDbl As Double
      Dim fLyrFile As FileInfo
      Dim LyrGra As IGraphicsLayer
      Dim ctrl As System.Windows.Forms.Control


      Try

         Select Case tTxtBox.Name

            Case txtGloFile.Name
               If txtGloFile.Text.Trim = "" Then
                  ' An empty layout path is allowed only when the mouse is over the browse button,
                  ' which means focus is leaving to open the file dialog.
                  ctrl = Me.GetChildAtPoint(Me.PointToClient(Windows.Forms.Control.MousePosition))
                  If ctrl.Name = btnGloDialog.Name Then
                     ' all right , btn GloFile dialogbox
                  Else
                     Throw New ApplicationException(String.Format("Error - Parameter {0} ", txtGloFile.Tag.ToString))
                  End If
               Else
                  ' A non-empty path must name an existing file.
                  fLyrFile = New FileInfo(txtGloFile.Text)
                  If Not fLyrFile.Exists Then
                     Throw New ApplicationException(String.Format("Error - Parameter {0} ", txtGloFile.Tag.ToString))
                  End If
               End If

            Case txtLyrName.Name
               ' The trimmed text is written back, so the name later saved carries no outer
               ' spaces.
               txtLyrName.Text = txtLyrName.Text.Trim
               If txtLyrName.Text = "" Then
                  Throw New ApplicationException(String.Format("Error - Parameter {0} ", txtLyrName.Tag.ToString))
               Else
                  Try
                     LyrGra = Nothing
                     ' FindLayer is relied on to throw when nothing matches. When it returns, the
                     ' information message comToolMsg_0025001 is shown for this name; Accept will
                     ' ask again before replacing the layer.
                     LyrGra = mBasicGraLyrs.FindLayer(txtLyrName.Text)
                     MsgBox(String.Format(gGeODin.GetResTerm("comToolMsg_0025001"), _
                                          vbNewLine, txtLyrName.Text), _
                            MsgBoxStyle.OkOnly + MsgBoxStyle.Information, _
                            gGeODin.GetResTitle("", mTool.Text))
                  Catch ex As Exception
                     ' all right , no Gra. Lyr with this name
                  End Try
               End If

            Case txtGlxScale.Name, txtGlxPageNo.Name
               Dim tInt As Integer
               ' Only convertibility is checked; the value is discarded and the text is not
               ' reformatted. CInt rounds, so "2.5" passes as 2 and "3.5" as 4.
               tInt = CInt(tTxtBox.Text)

            Case txtGraSize.Name, txtGraXOffset.Name, txtGraYOffset.Name
               ' Normalises the display under the current culture, e.g. "1.5" becomes "1.500".
               tDbl = CDbl(tTxtBox.Text)
               tTxtBox.Text = tDbl.ToString(mDblFormat)

         End Select

         ' Reached only if the single-field check passed; the other fields may still hold errors.
         frmErrorCheck()

      Catch ex As Exception
         MsgBox(String.Format(gGeODin.GetResTerm("comToolMsg_0025003"), _
                              vbNewLine, tTxtBox.Tag.ToString), _
                MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, gGeODin.GetResTitle("", Me.Text))
         ' Accept stays disabled until a later check over all fields succeeds.
         btnAccept.Enabled = False
      End Try

   End Sub

   ''' <summary>
   ''' Enables Accept only if both integer boxes and all three double boxes convert, the layer name
   ''' is non-blank and the layout file exists. The first failure throws and disables Accept without
   ''' a message.
   ''' </summary>
   Private Sub frmErrorCheck()

      Try


         Dim tInt As Integer
         Dim tDbl As Double
         Dim fLyrFile As FileInfo

         tInt = CInt(txtGlxScale.Text)
         tInt = CInt(txtGlxPageNo.Text)
         tDbl = CDbl(txtGraSize.Text)
         tDbl = CDbl(txtGraXOffset.Text)
         tDbl = CDbl(txtGraYOffset.Text)


         If txtLyrName.Text.Trim = "" Then
            Throw New ApplicationException(String.Format("Error - Parameter {0} ", txtLyrName.Tag.ToString))
         End If
         If txtGloFile.Text.Trim = "" Then
            Throw New ApplicationException(String.Format("Error - Parameter {0} ", txtGloFile.Tag.ToString))
         End If
         fLyrFile = New FileInfo(txtGloFile.Text)
         If Not fLyrFile.Exists Then
            Throw New ApplicationException(String.Format("Error - Parameter {0} ", txtGloFile.Tag.ToString))
         End If

         btnAccept.Enabled = True

      Catch ex As Exception
         btnAccept.Enabled = False
      End Try


   End Sub

   Private Sub btnGloDialog_Click(ByVal sender As System.Object, _
                                  ByVal e As System.EventArgs) Handles btnGloDialog.Click

      Dim objEnumGx As IEnumGxObject
      Dim tGxObj As IGxObject
      Dim gxDialog As IGxDialog
      Dim gxObjectFilter As IGxObjectFilter
      Dim igxCatalog As IGxCatalog
      Dim iGxFileFilter As IGxFileFilter
      Dim ctrl As System.Windows.Forms.Control
      Dim strTempFile As String
      Dim iGloIdx As Integer
      Dim bFileNameExistig As Boolean
      Dim fLyrFile As FileInfo

      gxDialog = New GxDialog

      ' Previous control in tab order; focus returns there if the dialog is cancelled.
      ctrl = Me.GetNextControl(btnGloDialog, False)

      gxObjectFilter = New GxFilterFileGeODinLayouts

      ' is a FileFilter for GLO-Files
      igxCatalog = gxDialog.InternalCatalog
      iGxFileFilter = igxCatalog.FileFilter

      ' if yes, get his Index
      iGloIdx = iGxFileFilter.FindFileType("GLO")

      ' Any existing GLO entry is removed so it can be re-added with this filter's name and icon.
      ' Resetting the index to -1 makes the next block run every time.
      If iGloIdx <> -1 Then
         iGxFileFilter.DeleteFileType(iGloIdx)
         iGloIdx = -1
      End If

      If iGloIdx < 0 Then
         ' The icon resource is written to the temp folder, because AddFileType takes an image
         ' file path. The file is overwritten on each click.
         strTempFile = Path.Combine(Path.GetTempPath, "GxFilterFileGeODinLayouts.bmp")
         My.Resources.cmdComToolLayout_16.Save(strTempFile)
         iGxFileFilter.AddFileType("glo", gxObjectFilter.Name, strTempFile)
      End If

      bFileNameExistig = (txtLyrName.Text.Trim = "")
      If Not bFileNameExistig Then
         If txtGloFile.Text.Trim <> "" Then
            fLyrFile = New FileInfo(txtGloFile.Text)
            bFileNameExistig = txtLyrName.Text = String.Format("{0} ({1})", txtQryName.Text, fLyrFile.Name)
         End If
      End If

      With gxDialog
         .ObjectFilter = gxObjectFilter
         .RememberLocation = True
         .AllowMultiSelect = False
         .Title = "GeODin - Layout"
         ' A parent handle of 0 is passed. With multi-select off, only the first returned object
         ' is read.
         If .DoModalOpen(0, objEnumGx) Then
            tGxObj = objEnumGx.Next

            fLyrFile = New FileInfo(tGxObj.FullName)

            Dim str As String = fLyrFile.FullName
            txtGloFile.Text = tGxObj.FullName
            If bFileNameExistig Then
               txtLyrName.Text = String.Format("{0} ({1})", txtQryName.Text, fLyrFile.Name)
            End If
            ' After a choice, focus moves to the scale box. frmErrorCheck is called because
            ' setting Text does not fire Leave.
            ctrl = Me.GetNextControl(btnGloDialog, True)
            ctrl = txtGlxScale
            frmErrorCheck()

         End If
      End With
      ' Focus goes to the scale box after a choice, or back to the previous control when the
      ' dialog was cancelled.
      ctrl.Focus()

   End Sub


End Class
