<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class QuateTorMdi
   Inherits System.Windows.Forms.Form

   'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
   <System.Diagnostics.DebuggerNonUserCode()>
   Protected Overrides Sub Dispose(ByVal disposing As Boolean)
      Try
         If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
         End If
      Finally
         MyBase.Dispose(disposing)
      End Try
   End Sub

   'Wird vom Windows Form-Designer benötigt.
   Private components As System.ComponentModel.IContainer

   'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
   'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
   'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
   <System.Diagnostics.DebuggerStepThrough()>
   Private Sub InitializeComponent()
      Me.components = New System.ComponentModel.Container()
      Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(QuateTorMdi))
      Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
      Me.tsmFile = New System.Windows.Forms.ToolStripMenuItem()
      Me.tsmNew = New System.Windows.Forms.ToolStripMenuItem()
      Me.tsmOpen = New System.Windows.Forms.ToolStripMenuItem()
      Me.tsmSave = New System.Windows.Forms.ToolStripMenuItem()
      Me.tsmSaveAs = New System.Windows.Forms.ToolStripMenuItem()
      Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripSeparator()
      Me.tsmRecentFiles = New System.Windows.Forms.ToolStripMenuItem()
      Me.tsmLastUsedFilesDummy = New System.Windows.Forms.ToolStripMenuItem()
      Me.ToolStripMenuItem4 = New System.Windows.Forms.ToolStripSeparator()
      Me.tsmExit = New System.Windows.Forms.ToolStripMenuItem()
      Me.tsmEdit = New System.Windows.Forms.ToolStripMenuItem()
      Me.tsmCut = New System.Windows.Forms.ToolStripMenuItem()
      Me.tsmCopy = New System.Windows.Forms.ToolStripMenuItem()
      Me.tsmPaste = New System.Windows.Forms.ToolStripMenuItem()
      Me.tsmDelete = New System.Windows.Forms.ToolStripMenuItem()
      Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator()
      Me.tsmPasteFromFile = New System.Windows.Forms.ToolStripMenuItem()
      Me.tsmRefresh = New System.Windows.Forms.ToolStripMenuItem()
      Me.tsmExecute = New System.Windows.Forms.ToolStripMenuItem()
      Me.tsmRunWithFileselect = New System.Windows.Forms.ToolStripMenuItem()
      Me.tsmRunWithFolderselect = New System.Windows.Forms.ToolStripMenuItem()
      Me.tsmRunWithManualParameter = New System.Windows.Forms.ToolStripMenuItem()
      Me.ToolStripMenuItem2 = New System.Windows.Forms.ToolStripSeparator()
      Me.tsmStop = New System.Windows.Forms.ToolStripMenuItem()
      Me.tsmPause = New System.Windows.Forms.ToolStripMenuItem()
      Me.tsmSingleStep = New System.Windows.Forms.ToolStripMenuItem()
      Me.tsmFilelist = New System.Windows.Forms.ToolStripMenuItem()
      Me.tsmTools = New System.Windows.Forms.ToolStripMenuItem()
      Me.tsmOptions = New System.Windows.Forms.ToolStripMenuItem()
      Me.tsmRegister = New System.Windows.Forms.ToolStripMenuItem()
      Me.tsmLicense = New System.Windows.Forms.ToolStripMenuItem()
      Me.ToolStripMenuItem5 = New System.Windows.Forms.ToolStripSeparator()
      Me.tsmOpenLogDirectory = New System.Windows.Forms.ToolStripMenuItem()
      Me.tsmWindow = New System.Windows.Forms.ToolStripMenuItem()
      Me.tsmCascade = New System.Windows.Forms.ToolStripMenuItem()
      Me.tsmTileVertical = New System.Windows.Forms.ToolStripMenuItem()
      Me.tsmTileHorizontal = New System.Windows.Forms.ToolStripMenuItem()
      Me.tsmCloseAll = New System.Windows.Forms.ToolStripMenuItem()
      Me.ToolStripMenuItem3 = New System.Windows.Forms.ToolStripSeparator()
      Me.tsmHelp = New System.Windows.Forms.ToolStripMenuItem()
      Me.tsmShowHelp = New System.Windows.Forms.ToolStripMenuItem()
      Me.tsmInfo = New System.Windows.Forms.ToolStripMenuItem()
      Me.ToolStrip1 = New System.Windows.Forms.ToolStrip()
      Me.tsbNew = New System.Windows.Forms.ToolStripButton()
      Me.tsbOpen = New System.Windows.Forms.ToolStripButton()
      Me.tsbSave = New System.Windows.Forms.ToolStripButton()
      Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
      Me.tsbUp = New System.Windows.Forms.ToolStripButton()
      Me.tsbFilelist = New System.Windows.Forms.ToolStripButton()
      Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
      Me.tsbRun = New System.Windows.Forms.ToolStripButton()
      Me.tsbRunWithFileselect = New System.Windows.Forms.ToolStripMenuItem()
      Me.tsbRunWithFolderselect = New System.Windows.Forms.ToolStripMenuItem()
      Me.tsbRunWithManualParameter = New System.Windows.Forms.ToolStripMenuItem()
      Me.tsbStop = New System.Windows.Forms.ToolStripButton()
      Me.tsbPause = New System.Windows.Forms.ToolStripButton()
      Me.tsbSingleStep = New System.Windows.Forms.ToolStripButton()
      Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
      Me.tstSearch = New System.Windows.Forms.ToolStripTextBox()
      Me.tsbCasesensitive = New System.Windows.Forms.ToolStripButton()
      Me.tsbFindNext = New System.Windows.Forms.ToolStripButton()
      Me.StatusStrip1 = New System.Windows.Forms.StatusStrip()
      Me.ToolStripProgressBar1 = New System.Windows.Forms.ToolStripProgressBar()
      Me.ToolStripStatusLabel1 = New System.Windows.Forms.ToolStripStatusLabel()
      Me.ToolStripImageList = New System.Windows.Forms.ImageList(Me.components)
      Me.MenuStrip1.SuspendLayout()
      Me.ToolStrip1.SuspendLayout()
      Me.StatusStrip1.SuspendLayout()
      Me.SuspendLayout()
      '
      'MenuStrip1
      '
      Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsmFile, Me.tsmEdit, Me.tsmExecute, Me.tsmTools, Me.tsmWindow, Me.tsmHelp})
      Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
      Me.MenuStrip1.MdiWindowListItem = Me.tsmWindow
      Me.MenuStrip1.Name = "MenuStrip1"
      Me.MenuStrip1.Size = New System.Drawing.Size(1284, 24)
      Me.MenuStrip1.TabIndex = 16
      Me.MenuStrip1.Text = "MenuStrip1"
      '
      'tsmFile
      '
      Me.tsmFile.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsmNew, Me.tsmOpen, Me.tsmSave, Me.tsmSaveAs, Me.ToolStripMenuItem1, Me.tsmRecentFiles, Me.ToolStripMenuItem4, Me.tsmExit})
      Me.tsmFile.Name = "tsmFile"
      Me.tsmFile.Size = New System.Drawing.Size(46, 20)
      Me.tsmFile.Text = "&Datei"
      '
      'tsmNew
      '
      Me.tsmNew.Image = My.Resources.Resources.New_16x
      Me.tsmNew.Name = "tsmNew"
      Me.tsmNew.Size = New System.Drawing.Size(207, 22)
      Me.tsmNew.Text = "&Neu"
      Me.tsmNew.ToolTipText = "Neuer Job"
      '
      'tsmOpen
      '
      Me.tsmOpen.Image = My.Resources.Resources.Open_16x
      Me.tsmOpen.Name = "tsmOpen"
      Me.tsmOpen.Size = New System.Drawing.Size(207, 22)
      Me.tsmOpen.Text = "&Öffnen"
      '
      'tsmSave
      '
      Me.tsmSave.Image = My.Resources.Resources.Save_16x
      Me.tsmSave.Name = "tsmSave"
      Me.tsmSave.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.S), System.Windows.Forms.Keys)
      Me.tsmSave.Size = New System.Drawing.Size(207, 22)
      Me.tsmSave.Text = "&Speichern"
      '
      'tsmSaveAs
      '
      Me.tsmSaveAs.Name = "tsmSaveAs"
      Me.tsmSaveAs.Size = New System.Drawing.Size(207, 22)
      Me.tsmSaveAs.Text = "Speichern unter..."
      '
      'ToolStripMenuItem1
      '
      Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
      Me.ToolStripMenuItem1.Size = New System.Drawing.Size(204, 6)
      '
      'tsmRecentFiles
      '
      Me.tsmRecentFiles.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsmLastUsedFilesDummy})
      Me.tsmRecentFiles.Name = "tsmRecentFiles"
      Me.tsmRecentFiles.Size = New System.Drawing.Size(207, 22)
      Me.tsmRecentFiles.Text = "Zuletzt geöffnete Dateien"
      '
      'tsmLastUsedFilesDummy
      '
      Me.tsmLastUsedFilesDummy.Name = "tsmLastUsedFilesDummy"
      Me.tsmLastUsedFilesDummy.Size = New System.Drawing.Size(117, 22)
      Me.tsmLastUsedFilesDummy.Text = "Dummy"
      '
      'ToolStripMenuItem4
      '
      Me.ToolStripMenuItem4.Name = "ToolStripMenuItem4"
      Me.ToolStripMenuItem4.Size = New System.Drawing.Size(204, 6)
      '
      'tsmExit
      '
      Me.tsmExit.Name = "tsmExit"
      Me.tsmExit.ShortcutKeys = CType((System.Windows.Forms.Keys.Alt Or System.Windows.Forms.Keys.F4), System.Windows.Forms.Keys)
      Me.tsmExit.Size = New System.Drawing.Size(207, 22)
      Me.tsmExit.Text = "Beenden"
      '
      'tsmEdit
      '
      Me.tsmEdit.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsmCut, Me.tsmCopy, Me.tsmPaste, Me.tsmDelete, Me.ToolStripSeparator4, Me.tsmPasteFromFile, Me.tsmRefresh})
      Me.tsmEdit.Name = "tsmEdit"
      Me.tsmEdit.Size = New System.Drawing.Size(75, 20)
      Me.tsmEdit.Text = "Bearbeiten"
      '
      'tsmCut
      '
      Me.tsmCut.Image = My.Resources.Resources.Cut_16x
      Me.tsmCut.Name = "tsmCut"
      Me.tsmCut.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.X), System.Windows.Forms.Keys)
      Me.tsmCut.Size = New System.Drawing.Size(193, 22)
      Me.tsmCut.Text = "Ausschneiden"
      '
      'tsmCopy
      '
      Me.tsmCopy.Image = My.Resources.Resources.Copy_16x
      Me.tsmCopy.Name = "tsmCopy"
      Me.tsmCopy.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.C), System.Windows.Forms.Keys)
      Me.tsmCopy.Size = New System.Drawing.Size(193, 22)
      Me.tsmCopy.Text = "Kopieren"
      '
      'tsmPaste
      '
      Me.tsmPaste.Image = My.Resources.Resources.Paste_16x
      Me.tsmPaste.Name = "tsmPaste"
      Me.tsmPaste.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.V), System.Windows.Forms.Keys)
      Me.tsmPaste.Size = New System.Drawing.Size(193, 22)
      Me.tsmPaste.Text = "Einfügen"
      '
      'tsmDelete
      '
      Me.tsmDelete.Image = My.Resources.Resources.Delete_16x
      Me.tsmDelete.Name = "tsmDelete"
      Me.tsmDelete.Size = New System.Drawing.Size(193, 22)
      Me.tsmDelete.Text = "Löschen"
      '
      'ToolStripSeparator4
      '
      Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
      Me.ToolStripSeparator4.Size = New System.Drawing.Size(190, 6)
      '
      'tsmPasteFromFile
      '
      Me.tsmPasteFromFile.Name = "tsmPasteFromFile"
      Me.tsmPasteFromFile.Size = New System.Drawing.Size(193, 22)
      Me.tsmPasteFromFile.Text = "Job aus Datei einfügen"
      '
      'tsmRefresh
      '
      Me.tsmRefresh.Name = "tsmRefresh"
      Me.tsmRefresh.Size = New System.Drawing.Size(193, 22)
      Me.tsmRefresh.Text = "Aktualisieren"
      '
      'tsmExecute
      '
      Me.tsmExecute.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsmRunWithFileselect, Me.tsmRunWithFolderselect, Me.tsmRunWithManualParameter, Me.ToolStripMenuItem2, Me.tsmStop, Me.tsmPause, Me.tsmSingleStep, Me.tsmFilelist})
      Me.tsmExecute.Name = "tsmExecute"
      Me.tsmExecute.Size = New System.Drawing.Size(74, 20)
      Me.tsmExecute.Text = "Ausführen"
      '
      'tsmRunWithFileselect
      '
      Me.tsmRunWithFileselect.Image = My.Resources.Resources.StartDateiliste_16x
      Me.tsmRunWithFileselect.Name = "tsmRunWithFileselect"
      Me.tsmRunWithFileselect.Size = New System.Drawing.Size(156, 22)
      Me.tsmRunWithFileselect.Text = "Dateiauswahl"
      Me.tsmRunWithFileselect.ToolTipText = "Job über eine Ddateiauswahl starten"
      '
      'tsmRunWithFolderselect
      '
      Me.tsmRunWithFolderselect.Image = My.Resources.Resources.StartOrdner_16x
      Me.tsmRunWithFolderselect.Name = "tsmRunWithFolderselect"
      Me.tsmRunWithFolderselect.Size = New System.Drawing.Size(156, 22)
      Me.tsmRunWithFolderselect.Text = "Ordner"
      Me.tsmRunWithFolderselect.ToolTipText = "Job über Dateien einer Ordnerauswahl laufen lassen"
      '
      'tsmRunWithManualParameter
      '
      Me.tsmRunWithManualParameter.Image = My.Resources.Resources.StartManuell_16x
      Me.tsmRunWithManualParameter.Name = "tsmRunWithManualParameter"
      Me.tsmRunWithManualParameter.Size = New System.Drawing.Size(156, 22)
      Me.tsmRunWithManualParameter.Text = "Manuell"
      Me.tsmRunWithManualParameter.ToolTipText = "Job mit Parametern starten"
      '
      'ToolStripMenuItem2
      '
      Me.ToolStripMenuItem2.Name = "ToolStripMenuItem2"
      Me.ToolStripMenuItem2.Size = New System.Drawing.Size(153, 6)
      Me.ToolStripMenuItem2.Visible = False
      '
      'tsmStop
      '
      Me.tsmStop.Image = My.Resources.Resources.Stop_16x
      Me.tsmStop.Name = "tsmStop"
      Me.tsmStop.Size = New System.Drawing.Size(156, 22)
      Me.tsmStop.Text = "Stop"
      Me.tsmStop.Visible = False
      '
      'tsmPause
      '
      Me.tsmPause.Image = My.Resources.Resources.Pause_16x
      Me.tsmPause.Name = "tsmPause"
      Me.tsmPause.ShortcutKeys = System.Windows.Forms.Keys.F5
      Me.tsmPause.Size = New System.Drawing.Size(156, 22)
      Me.tsmPause.Text = "Pause"
      Me.tsmPause.Visible = False
      '
      'tsmSingleStep
      '
      Me.tsmSingleStep.Image = My.Resources.Resources.SingleStep_16x
      Me.tsmSingleStep.Name = "tsmSingleStep"
      Me.tsmSingleStep.ShortcutKeys = System.Windows.Forms.Keys.F8
      Me.tsmSingleStep.Size = New System.Drawing.Size(156, 22)
      Me.tsmSingleStep.Text = "Einzelschritt"
      Me.tsmSingleStep.Visible = False
      '
      'tsmFilelist
      '
      Me.tsmFilelist.Image = CType(resources.GetObject("tsmFilelist.Image"), System.Drawing.Image)
      Me.tsmFilelist.Name = "tsmFilelist"
      Me.tsmFilelist.Size = New System.Drawing.Size(156, 22)
      Me.tsmFilelist.Text = "Dateiliste"
      Me.tsmFilelist.ToolTipText = "Dateiliste für Job zusammenstellen"
      Me.tsmFilelist.Visible = False
      '
      'tsmTools
      '
      Me.tsmTools.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsmOptions, Me.tsmRegister, Me.tsmLicense, Me.ToolStripMenuItem5, Me.tsmOpenLogDirectory})
      Me.tsmTools.Name = "tsmTools"
      Me.tsmTools.Size = New System.Drawing.Size(50, 20)
      Me.tsmTools.Text = "Extras"
      '
      'tsmOptions
      '
      Me.tsmOptions.Name = "tsmOptions"
      Me.tsmOptions.Size = New System.Drawing.Size(188, 22)
      Me.tsmOptions.Text = "Optionen..."
      '
      'tsmRegister
      '
      Me.tsmRegister.Name = "tsmRegister"
      Me.tsmRegister.Size = New System.Drawing.Size(188, 22)
      Me.tsmRegister.Text = "Registrieren..."
      '
      'tsmLicense
      '
      Me.tsmLicense.Name = "tsmLicense"
      Me.tsmLicense.Size = New System.Drawing.Size(188, 22)
      Me.tsmLicense.Text = "Lizenzen"
      '
      'ToolStripMenuItem5
      '
      Me.ToolStripMenuItem5.Name = "ToolStripMenuItem5"
      Me.ToolStripMenuItem5.Size = New System.Drawing.Size(185, 6)
      '
      'tsmOpenLogDirectory
      '
      Me.tsmOpenLogDirectory.Name = "tsmOpenLogDirectory"
      Me.tsmOpenLogDirectory.Size = New System.Drawing.Size(188, 22)
      Me.tsmOpenLogDirectory.Text = "Öffne Log Verzeichnis"
      '
      'tsmWindow
      '
      Me.tsmWindow.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsmCascade, Me.tsmTileVertical, Me.tsmTileHorizontal, Me.tsmCloseAll, Me.ToolStripMenuItem3})
      Me.tsmWindow.Name = "tsmWindow"
      Me.tsmWindow.Size = New System.Drawing.Size(57, 20)
      Me.tsmWindow.Text = "&Fenster"
      Me.tsmWindow.Visible = False
      '
      'tsmCascade
      '
      Me.tsmCascade.Name = "tsmCascade"
      Me.tsmCascade.Size = New System.Drawing.Size(155, 22)
      Me.tsmCascade.Text = "Ü&berlappend"
      '
      'tsmTileVertical
      '
      Me.tsmTileVertical.Name = "tsmTileVertical"
      Me.tsmTileVertical.Size = New System.Drawing.Size(155, 22)
      Me.tsmTileVertical.Text = "&Nebeneinander"
      '
      'tsmTileHorizontal
      '
      Me.tsmTileHorizontal.Name = "tsmTileHorizontal"
      Me.tsmTileHorizontal.Size = New System.Drawing.Size(155, 22)
      Me.tsmTileHorizontal.Text = "&Untereinander"
      '
      'tsmCloseAll
      '
      Me.tsmCloseAll.Name = "tsmCloseAll"
      Me.tsmCloseAll.Size = New System.Drawing.Size(155, 22)
      Me.tsmCloseAll.Text = "&Alle schließen"
      Me.tsmCloseAll.Visible = False
      '
      'ToolStripMenuItem3
      '
      Me.ToolStripMenuItem3.Name = "ToolStripMenuItem3"
      Me.ToolStripMenuItem3.Size = New System.Drawing.Size(152, 6)
      '
      'tsmHelp
      '
      Me.tsmHelp.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsmShowHelp, Me.tsmInfo})
      Me.tsmHelp.Name = "tsmHelp"
      Me.tsmHelp.Size = New System.Drawing.Size(44, 20)
      Me.tsmHelp.Text = "Hilfe"
      '
      'tsmShowHelp
      '
      Me.tsmShowHelp.Name = "tsmShowHelp"
      Me.tsmShowHelp.Size = New System.Drawing.Size(149, 22)
      Me.tsmShowHelp.Text = "Hilfe anzeigen"
      '
      'tsmInfo
      '
      Me.tsmInfo.Name = "tsmInfo"
      Me.tsmInfo.Size = New System.Drawing.Size(149, 22)
      Me.tsmInfo.Text = "Info..."
      '
      'ToolStrip1
      '
      Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsbNew, Me.tsbOpen, Me.tsbSave, Me.ToolStripSeparator1, Me.tsbUp, Me.tsbFilelist, Me.ToolStripSeparator2, Me.tsbRun, Me.tsbRunWithFileselect, Me.tsbRunWithFolderselect, Me.tsbRunWithManualParameter, Me.tsbStop, Me.tsbPause, Me.tsbSingleStep, Me.ToolStripSeparator3, Me.tstSearch, Me.tsbCasesensitive, Me.tsbFindNext})
      Me.ToolStrip1.Location = New System.Drawing.Point(0, 24)
      Me.ToolStrip1.Name = "ToolStrip1"
      Me.ToolStrip1.Size = New System.Drawing.Size(1284, 25)
      Me.ToolStrip1.TabIndex = 17
      Me.ToolStrip1.Text = "ToolStrip1"
      '
      'tsbNew
      '
      Me.tsbNew.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
      Me.tsbNew.Image = My.Resources.Resources.New_16x
      Me.tsbNew.Name = "tsbNew"
      Me.tsbNew.Size = New System.Drawing.Size(23, 22)
      Me.tsbNew.Text = "Neu"
      Me.tsbNew.ToolTipText = "Neuer Job"
      '
      'tsbOpen
      '
      Me.tsbOpen.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
      Me.tsbOpen.Image = My.Resources.Resources.Open_16x
      Me.tsbOpen.Name = "tsbOpen"
      Me.tsbOpen.Size = New System.Drawing.Size(23, 22)
      Me.tsbOpen.Text = "Öffnen"
      '
      'tsbSave
      '
      Me.tsbSave.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
      Me.tsbSave.Image = My.Resources.Resources.Save_16x
      Me.tsbSave.Name = "tsbSave"
      Me.tsbSave.Size = New System.Drawing.Size(23, 22)
      Me.tsbSave.Text = "Speichern"
      '
      'ToolStripSeparator1
      '
      Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
      Me.ToolStripSeparator1.Size = New System.Drawing.Size(6, 25)
      '
      'tsbUp
      '
      Me.tsbUp.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
      Me.tsbUp.Image = CType(resources.GetObject("tsbUp.Image"), System.Drawing.Image)
      Me.tsbUp.ImageTransparentColor = System.Drawing.Color.Magenta
      Me.tsbUp.Name = "tsbUp"
      Me.tsbUp.Size = New System.Drawing.Size(23, 22)
      Me.tsbUp.Text = "Hoch"
      Me.tsbUp.ToolTipText = "Aktion nach oben schieben"
      Me.tsbUp.Visible = False
      '
      'tsbFilelist
      '
      Me.tsbFilelist.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
      Me.tsbFilelist.Image = CType(resources.GetObject("tsbFilelist.Image"), System.Drawing.Image)
      Me.tsbFilelist.ImageTransparentColor = System.Drawing.Color.Magenta
      Me.tsbFilelist.Name = "tsbFilelist"
      Me.tsbFilelist.Size = New System.Drawing.Size(23, 22)
      Me.tsbFilelist.Text = "Dateiliste"
      Me.tsbFilelist.ToolTipText = "Dateiliste für Job zusammenstellen"
      Me.tsbFilelist.Visible = False
      '
      'ToolStripSeparator2
      '
      Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
      Me.ToolStripSeparator2.Size = New System.Drawing.Size(6, 25)
      Me.ToolStripSeparator2.Visible = False
      '
      'tsbRun
      '
      Me.tsbRun.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
      Me.tsbRun.Image = My.Resources.Resources.Start_16x
      Me.tsbRun.Name = "tsbRun"
      Me.tsbRun.Size = New System.Drawing.Size(23, 22)
      Me.tsbRun.Text = "Starten"
      Me.tsbRun.ToolTipText = "Den Job starten"
      Me.tsbRun.Visible = False
      '
      'tsbRunWithFileselect
      '
      Me.tsbRunWithFileselect.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
      Me.tsbRunWithFileselect.Image = My.Resources.Resources.StartDateiliste_16x
      Me.tsbRunWithFileselect.Name = "tsbRunWithFileselect"
      Me.tsbRunWithFileselect.Size = New System.Drawing.Size(28, 25)
      Me.tsbRunWithFileselect.Text = "Dateiauswahl"
      Me.tsbRunWithFileselect.ToolTipText = "Job über eine Ddateiauswahl starten"
      '
      'tsbRunWithFolderselect
      '
      Me.tsbRunWithFolderselect.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
      Me.tsbRunWithFolderselect.Image = My.Resources.Resources.StartOrdner_16x
      Me.tsbRunWithFolderselect.Name = "tsbRunWithFolderselect"
      Me.tsbRunWithFolderselect.Size = New System.Drawing.Size(28, 25)
      Me.tsbRunWithFolderselect.Text = "Ordner"
      Me.tsbRunWithFolderselect.ToolTipText = "Job über Dateien einer Ordnerauswahl laufen lassen"
      '
      'tsbRunWithManualParameter
      '
      Me.tsbRunWithManualParameter.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
      Me.tsbRunWithManualParameter.Image = My.Resources.Resources.StartManuell_16x
      Me.tsbRunWithManualParameter.Name = "tsbRunWithManualParameter"
      Me.tsbRunWithManualParameter.Size = New System.Drawing.Size(28, 25)
      Me.tsbRunWithManualParameter.Text = "Manuell"
      Me.tsbRunWithManualParameter.ToolTipText = "Job mit Parametern starten"
      '
      'tsbStop
      '
      Me.tsbStop.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
      Me.tsbStop.Enabled = False
      Me.tsbStop.Image = My.Resources.Resources.Stop_16x
      Me.tsbStop.Name = "tsbStop"
      Me.tsbStop.Size = New System.Drawing.Size(23, 22)
      Me.tsbStop.Text = "Stopp"
      '
      'tsbPause
      '
      Me.tsbPause.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
      Me.tsbPause.Enabled = False
      Me.tsbPause.Image = My.Resources.Resources.Pause_16x
      Me.tsbPause.ImageTransparentColor = System.Drawing.Color.Magenta
      Me.tsbPause.Name = "tsbPause"
      Me.tsbPause.Size = New System.Drawing.Size(23, 22)
      Me.tsbPause.Text = "Pause"
      '
      'tsbSingleStep
      '
      Me.tsbSingleStep.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
      Me.tsbSingleStep.Enabled = False
      Me.tsbSingleStep.Image = My.Resources.Resources.SingleStep_16x
      Me.tsbSingleStep.ImageTransparentColor = System.Drawing.Color.Magenta
      Me.tsbSingleStep.Name = "tsbSingleStep"
      Me.tsbSingleStep.Size = New System.Drawing.Size(23, 22)
      Me.tsbSingleStep.Text = "Single step"
      '
      'ToolStripSeparator3
      '
      Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
      Me.ToolStripSeparator3.Size = New System.Drawing.Size(6, 25)
      '
      'tstSearch
      '
      Me.tstSearch.Font = New System.Drawing.Font("Segoe UI", 9.0!)
      Me.tstSearch.Name = "tstSearch"
      Me.tstSearch.Size = New System.Drawing.Size(200, 25)
      '
      'tsbCasesensitive
      '
      Me.tsbCasesensitive.CheckOnClick = True
      Me.tsbCasesensitive.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
      Me.tsbCasesensitive.Image = My.Resources.Resources.Font_16x
      Me.tsbCasesensitive.ImageTransparentColor = System.Drawing.Color.Magenta
      Me.tsbCasesensitive.Name = "tsbCasesensitive"
      Me.tsbCasesensitive.Size = New System.Drawing.Size(23, 22)
      Me.tsbCasesensitive.Text = "Casesensitive"
      '
      'tsbFindNext
      '
      Me.tsbFindNext.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
      Me.tsbFindNext.Enabled = False
      Me.tsbFindNext.Image = My.Resources.Resources.Search_16x
      Me.tsbFindNext.ImageTransparentColor = System.Drawing.Color.Magenta
      Me.tsbFindNext.Name = "tsbFindNext"
      Me.tsbFindNext.Size = New System.Drawing.Size(23, 22)
      Me.tsbFindNext.Text = "Find"
      '
      'StatusStrip1
      '
      Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripProgressBar1, Me.ToolStripStatusLabel1})
      Me.StatusStrip1.Location = New System.Drawing.Point(0, 790)
      Me.StatusStrip1.Name = "StatusStrip1"
      Me.StatusStrip1.Size = New System.Drawing.Size(1284, 22)
      Me.StatusStrip1.TabIndex = 19
      Me.StatusStrip1.Text = "StatusStrip1"
      '
      'ToolStripProgressBar1
      '
      Me.ToolStripProgressBar1.Name = "ToolStripProgressBar1"
      Me.ToolStripProgressBar1.Size = New System.Drawing.Size(200, 16)
      Me.ToolStripProgressBar1.Visible = False
      '
      'ToolStripStatusLabel1
      '
      Me.ToolStripStatusLabel1.Name = "ToolStripStatusLabel1"
      Me.ToolStripStatusLabel1.Size = New System.Drawing.Size(1269, 17)
      Me.ToolStripStatusLabel1.Spring = True
      Me.ToolStripStatusLabel1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
      '
      'ToolStripImageList
      '
      Me.ToolStripImageList.ImageStream = CType(resources.GetObject("ToolStripImageList.ImageStream"), System.Windows.Forms.ImageListStreamer)
      Me.ToolStripImageList.TransparentColor = System.Drawing.Color.Transparent
      Me.ToolStripImageList.Images.SetKeyName(0, "Pause")
      Me.ToolStripImageList.Images.SetKeyName(1, "Start")
      '
      'QuateTorMdi
      '
      Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
      Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
      Me.ClientSize = New System.Drawing.Size(1284, 812)
      Me.Controls.Add(Me.StatusStrip1)
      Me.Controls.Add(Me.ToolStrip1)
      Me.Controls.Add(Me.MenuStrip1)
      Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
      Me.IsMdiContainer = True
      Me.KeyPreview = True
      Me.MainMenuStrip = Me.MenuStrip1
      Me.Name = "QuateTorMdi"
      Me.Text = "QuateTor 2.0"
      Me.MenuStrip1.ResumeLayout(False)
      Me.MenuStrip1.PerformLayout()
      Me.ToolStrip1.ResumeLayout(False)
      Me.ToolStrip1.PerformLayout()
      Me.StatusStrip1.ResumeLayout(False)
      Me.StatusStrip1.PerformLayout()
      Me.ResumeLayout(False)
      Me.PerformLayout()

   End Sub
   Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
   Friend WithEvents tsmFile As System.Windows.Forms.ToolStripMenuItem
   Friend WithEvents tsmNew As System.Windows.Forms.ToolStripMenuItem
   Friend WithEvents tsmOpen As System.Windows.Forms.ToolStripMenuItem
   Friend WithEvents tsmSave As System.Windows.Forms.ToolStripMenuItem
   Friend WithEvents tsmSaveAs As System.Windows.Forms.ToolStripMenuItem
   Friend WithEvents ToolStripMenuItem1 As ToolStripSeparator
   Friend WithEvents tsmExit As System.Windows.Forms.ToolStripMenuItem
   Friend WithEvents tsmEdit As System.Windows.Forms.ToolStripMenuItem
   Friend WithEvents tsmCut As System.Windows.Forms.ToolStripMenuItem
   Friend WithEvents tsmCopy As System.Windows.Forms.ToolStripMenuItem
   Friend WithEvents tsmPaste As System.Windows.Forms.ToolStripMenuItem
   Friend WithEvents tsmDelete As System.Windows.Forms.ToolStripMenuItem
   Friend WithEvents ToolStripSeparator4 As System.Windows.Forms.ToolStripSeparator
   Friend WithEvents tsmPasteFromFile As System.Windows.Forms.ToolStripMenuItem
   Friend WithEvents tsmExecute As System.Windows.Forms.ToolStripMenuItem
   Friend WithEvents ToolStripMenuItem2 As System.Windows.Forms.ToolStripSeparator
   Friend WithEvents tsmTools As System.Windows.Forms.ToolStripMenuItem
   Friend WithEvents tsmHelp As System.Windows.Forms.ToolStripMenuItem
   Friend WithEvents tsmShowHelp As ToolStripMenuItem
   Friend WithEvents tsmInfo As ToolStripMenuItem
   Friend WithEvents ToolStrip1 As ToolStrip
   Friend WithEvents tsbNew As ToolStripButton
   Friend WithEvents tsbOpen As ToolStripButton
   Friend WithEvents tsbSave As ToolStripButton
   Friend WithEvents ToolStripSeparator1 As ToolStripSeparator
   Friend WithEvents tsbUp As ToolStripButton
   Friend WithEvents tsbFilelist As ToolStripButton
   Friend WithEvents ToolStripSeparator2 As ToolStripSeparator
   Friend WithEvents tsbRun As ToolStripButton
   Friend WithEvents tsmWindow As ToolStripMenuItem
   Friend WithEvents tsmCascade As ToolStripMenuItem
   Friend WithEvents tsmTileVertical As ToolStripMenuItem
   Friend WithEvents tsmTileHorizontal As ToolStripMenuItem
   Friend WithEvents tsmCloseAll As ToolStripMenuItem
   Friend WithEvents tsmFilelist As ToolStripMenuItem
   Friend WithEvents ToolStripMenuItem3 As ToolStripSeparator
   Friend WithEvents StatusStrip1 As StatusStrip
   Friend WithEvents ToolStripProgressBar1 As ToolStripProgressBar
   Friend WithEvents ToolStripStatusLabel1 As ToolStripStatusLabel
   Friend WithEvents tsmRunWithFileselect As ToolStripMenuItem
   Friend WithEvents tsmRunWithFolderselect As ToolStripMenuItem
   Friend WithEvents tsmRunWithManualParameter As ToolStripMenuItem
   Friend WithEvents tsbRunWithFileselect As ToolStripMenuItem
   Friend WithEvents tsbRunWithFolderselect As ToolStripMenuItem
   Friend WithEvents tsbRunWithManualParameter As ToolStripMenuItem
   Private WithEvents tsbSingleStep As ToolStripButton
   Private WithEvents tsbStop As ToolStripButton
   Private WithEvents tsbPause As ToolStripButton
   Private WithEvents ToolStripImageList As ImageList
   Private WithEvents tsmStop As ToolStripMenuItem
   Private WithEvents tsmPause As ToolStripMenuItem
   Private WithEvents tsmSingleStep As ToolStripMenuItem
   Private WithEvents tsmLicense As ToolStripMenuItem
   Private WithEvents tsmOptions As ToolStripMenuItem
   Private WithEvents tsmRegister As ToolStripMenuItem
   Private WithEvents ToolStripMenuItem5 As ToolStripSeparator
   Private WithEvents tsmOpenLogDirectory As ToolStripMenuItem
   Private WithEvents tsmRecentFiles As ToolStripMenuItem
   Private WithEvents ToolStripMenuItem4 As ToolStripSeparator
   Private WithEvents tsmLastUsedFilesDummy As ToolStripMenuItem
   Private WithEvents tsbFindNext As ToolStripButton
   Private WithEvents ToolStripSeparator3 As ToolStripSeparator
   Private WithEvents tstSearch As ToolStripTextBox
   Private WithEvents tsbCasesensitive As ToolStripButton
   Private WithEvents tsmRefresh As ToolStripMenuItem
End Class
