Partial Class frmCASSelector
    Inherits System.Windows.Forms.Form

    Friend WithEvents lblMain As ComponentFactory.Krypton.Toolkit.KryptonWrapLabel
    Friend WithEvents KryptonWrapLabel1 As ComponentFactory.Krypton.Toolkit.KryptonWrapLabel
    Friend WithEvents pnl2010 As ComponentFactory.Krypton.Toolkit.KryptonPanel
    Friend WithEvents pnl2013 As ComponentFactory.Krypton.Toolkit.KryptonPanel
    Friend WithEvents pnlExcludedHosts As ComponentFactory.Krypton.Toolkit.KryptonPanel
    Friend WithEvents tv2013 As Infragistics.Win.UltraWinTree.UltraTree
    Friend WithEvents tv2010 As Infragistics.Win.UltraWinTree.UltraTree
    Friend WithEvents hdrNav As ComponentFactory.Krypton.Toolkit.KryptonHeader
    Friend WithEvents btnCancel As ComponentFactory.Krypton.Toolkit.ButtonSpecAny
    Friend WithEvents btnPrev As ComponentFactory.Krypton.Toolkit.ButtonSpecAny
    Friend WithEvents btnNext As ComponentFactory.Krypton.Toolkit.ButtonSpecAny
    Friend WithEvents lblSearchingAD As System.Windows.Forms.Label
    Friend WithEvents picSearchingAD As System.Windows.Forms.PictureBox
    Friend WithEvents btnSave As ComponentFactory.Krypton.Toolkit.ButtonSpecAny
    Friend WithEvents KryptonWrapLabel2 As ComponentFactory.Krypton.Toolkit.KryptonWrapLabel
    Friend WithEvents pnlStart As ComponentFactory.Krypton.Toolkit.KryptonPanel
    Friend WithEvents KryptonWrapLabel3 As ComponentFactory.Krypton.Toolkit.KryptonWrapLabel
    Friend WithEvents grpExcludedHosts As ComponentFactory.Krypton.Toolkit.KryptonHeaderGroup
    Friend WithEvents btnRemoveSelected As ComponentFactory.Krypton.Toolkit.ButtonSpecHeaderGroup
    Friend WithEvents lvExcluded As System.Windows.Forms.ListView
    Friend WithEvents colExcludedName As System.Windows.Forms.ColumnHeader
    Friend WithEvents colExcludedSite As System.Windows.Forms.ColumnHeader
    Friend WithEvents colExcludedMigHost As System.Windows.Forms.ColumnHeader
    Friend WithEvents pnlExcludeDesc As ComponentFactory.Krypton.Toolkit.KryptonPanel
    Friend WithEvents btnChooseHost As ComponentFactory.Krypton.Toolkit.KryptonButton
    Friend WithEvents grp2013Selector As ComponentFactory.Krypton.Toolkit.KryptonHeaderGroup
    Friend WithEvents btn2013SelectorOk As ComponentFactory.Krypton.Toolkit.ButtonSpecHeaderGroup
    Friend WithEvents btn2013SelectorCancel As ComponentFactory.Krypton.Toolkit.ButtonSpecHeaderGroup
    Friend WithEvents grp2010Selector As ComponentFactory.Krypton.Toolkit.KryptonHeaderGroup
    Friend WithEvents btn2010SelectorOK As ComponentFactory.Krypton.Toolkit.ButtonSpecHeaderGroup
    Friend WithEvents btn2010SelectorCancel As ComponentFactory.Krypton.Toolkit.ButtonSpecHeaderGroup
    Friend WithEvents images16 As System.Windows.Forms.ImageList
    Friend WithEvents colExcludedDate As System.Windows.Forms.ColumnHeader
    Friend WithEvents colExcludedVersion As System.Windows.Forms.ColumnHeader

    Friend WithEvents btnGet2010ExclusionsFromOtherHost As ComponentFactory.Krypton.Toolkit.ButtonSpecHeaderGroup
    Friend WithEvents btnGet2013ExclusionsFromOtherHost As ComponentFactory.Krypton.Toolkit.ButtonSpecHeaderGroup
    Friend WithEvents grp2010OtherHosts As ComponentFactory.Krypton.Toolkit.KryptonHeaderGroup
    Friend WithEvents list2010OtherHosts As ComponentFactory.Krypton.Toolkit.KryptonListBox
    Friend WithEvents grp2013OtherHosts As ComponentFactory.Krypton.Toolkit.KryptonHeaderGroup
    Friend WithEvents list2013OtherHosts As ComponentFactory.Krypton.Toolkit.KryptonListBox
End Class
