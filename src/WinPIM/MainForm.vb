' Holds the main window's controls: Windows Forms context-menu items plus SandRibbon buttons,
' popups, menu items, separators and chunks, on a ribbon-style form. Each control sits in a
' WithEvents field, so methods of the class can bind to its events with Handles clauses.
Namespace WinPIM
Partial Class MainForm
    Inherits Divelements.SandRibbon.RibbonForm

#Region " Windows Form Designer generated code "

    ''' <summary>
    ''' Friend makes these fields reachable from any code in the same assembly, not only from this
    ''' form. WithEvents turns each field into a property whose setter moves any Handles-bound
    ''' handlers from the old object to the newly assigned one.
    ''' </summary>
    Friend WithEvents StripMenuItem01 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents StripMenuItem02 As System.Windows.Forms.ToolStripMenuItem
    ''' <summary>
    ''' ContextMenu has the same name as the ContextMenu property inherited from Control, so Shadows
    ''' hides that member. Through a MainForm reference the name means this ContextMenuStrip, while
    ''' code holding a base-type reference still reaches the inherited property.
    ''' </summary>
    Friend Shadows WithEvents ContextMenu As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents StripMenuItem03 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents StripMenuItem04 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents StripMenuItem05 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents StripMenuItem06 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents StripMenuItem07 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents StripMenuItem08 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents StripMenuItem09 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents StripMenuItem10 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents StripMenuItem112 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents StripMenuItem12 As System.Windows.Forms.ToolStripMenuItem
    ''' <summary>
    ''' From here on the fields use SandRibbon types rather than Windows Forms menu types, so their
    ''' events and properties come from that library's classes.
    ''' </summary>
    Friend WithEvents RibbonButton01 As Divelements.SandRibbon.Button
    Friend WithEvents RibbonButton02 As Divelements.SandRibbon.Button
    Friend WithEvents RibbonPopup01 As Divelements.SandRibbon.Popup
    Friend WithEvents RibbonMenuItem01 As Divelements.SandRibbon.MenuItem
    Friend WithEvents RibbonSeparator01 As Divelements.SandRibbon.Separator
    Friend WithEvents RibbonChunk01 As Divelements.SandRibbon.RibbonChunk
    Friend WithEvents RibbonButton03 As Divelements.SandRibbon.Button
    Friend WithEvents RibbonChunk02 As Divelements.SandRibbon.RibbonChunk
    Friend WithEvents RibbonButton04 As Divelements.SandRibbon.Button
    Friend WithEvents RibbonButton05 As Divelements.SandRibbon.Button
    Friend WithEvents RibbonButton06 As Divelements.SandRibbon.Button
    Friend WithEvents RibbonPopup02 As Divelements.SandRibbon.Popup
    Friend WithEvents CopyMenuItem2 As Divelements.SandRibbon.MenuItem
    Friend WithEvents ExportMenuItem2 As Divelements.SandRibbon.MenuItem
    Friend WithEvents RibbonMenuItem04 As Divelements.SandRibbon.MenuItem
    Friend WithEvents ImportMenuItem3 As Divelements.SandRibbon.MenuItem
    Friend WithEvents DeleteMenuItem As Divelements.SandRibbon.MenuItem
    Friend WithEvents RenameMenuItem As Divelements.SandRibbon.MenuItem
    Friend WithEvents RibbonChunk03 As Divelements.SandRibbon.RibbonChunk
    Friend WithEvents CloudButton As Divelements.SandRibbon.Button
    Friend WithEvents ActionButton As Divelements.SandRibbon.Button
    Friend WithEvents RibbonPopup03 As Divelements.SandRibbon.Popup
    Friend WithEvents RibbonMenuItem08 As Divelements.SandRibbon.MenuItem
    Friend WithEvents RibbonMenuItem09 As Divelements.SandRibbon.MenuItem
    Friend WithEvents ContactMenuItem2 As Divelements.SandRibbon.MenuItem
    Friend WithEvents RibbonPopup04 As Divelements.SandRibbon.Popup
    Friend WithEvents RibbonMenuItem112 As Divelements.SandRibbon.MenuItem
    Friend WithEvents RibbonChunk04 As Divelements.SandRibbon.RibbonChunk
    Friend WithEvents RibbonButton09 As Divelements.SandRibbon.Button
    Friend WithEvents RibbonMenuItem122 As Divelements.SandRibbon.MenuItem
    Friend WithEvents RibbonMenuItem13 As Divelements.SandRibbon.MenuItem
    Friend WithEvents RibbonMenuItem14 As Divelements.SandRibbon.MenuItem
    Friend WithEvents RibbonMenuItem152 As Divelements.SandRibbon.MenuItem
    Friend WithEvents RibbonMenuItem16 As Divelements.SandRibbon.MenuItem
    ''' <summary>
    ''' Like every field here, this one starts as Nothing, and a handler declared with Handles for
    ''' it receives no events until an object is assigned to the field.
    ''' </summary>
    Friend WithEvents EditMenuItem2 As Divelements.SandRibbon.MenuItem
#End Region

End Class

End Namespace
