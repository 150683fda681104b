Namespace Finestre
Partial Class frmMain
    Inherits System.Windows.Forms.Form

    Friend WithEvents msStrumentiOpzioni As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents msStrumentiOpzioniDebug As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents msStrumentiSep1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents msStrumentiAvvio As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents msStrumentiUltimoProgetto As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents msStrumentiExitWithNoClient As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents msStrumentiSep2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents msStrumentiRidotto As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents msStart As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents msStop As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents msAiuto As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents msAiutoGuida As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents msAiutoSep1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents msAiutoRegistrazione As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents msAiutoAbout As System.Windows.Forms.ToolStripMenuItem

    Friend WithEvents ts As System.Windows.Forms.ToolStrip
    Friend WithEvents tsNuovo As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsApri As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsSalva As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsSep1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tsConnessione As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsDispositivo As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsVariabile As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsSep2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tsTaglia As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsCopia As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsIncolla As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsElimina As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsProperty As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsSep3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tsStart As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsStop As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsSep4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tsEsci As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsHelp As System.Windows.Forms.ToolStripButton
    Friend WithEvents cmsTV As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents cmTaglia As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cmCopia As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cmIncolla As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cmElimina As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cmProprietà As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cmSep1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents cmSep2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents cmConnessione As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cmDispositivo As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cmVariabile As System.Windows.Forms.ToolStripMenuItem

    Friend WithEvents bsVariabile As System.Windows.Forms.BindingSource
    Friend WithEvents grdDisp As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents bsDispositivo As System.Windows.Forms.BindingSource
    Friend WithEvents msFileEsporta As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CultureManager1 As Landador.Utils.CultureManager
    Friend WithEvents msStrumentiItaliano As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents msStrumentiInglese As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents pnlInfo As System.Windows.Forms.Panel
    Friend WithEvents lblReadRequests As System.Windows.Forms.Label
    Friend WithEvents lblReadRequestsLbl As System.Windows.Forms.Label
    Friend WithEvents lblWriteErrors As System.Windows.Forms.Label
    Friend WithEvents lblWriteErrorsLbl As System.Windows.Forms.Label
End Class
End Namespace
