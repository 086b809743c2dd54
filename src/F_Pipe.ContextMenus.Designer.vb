Partial Class F_Pipe
#Region "Инициализация компонентов"
    Inherits System.Windows.Forms.Form

    Friend WithEvents cSurf As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cSurfMove As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cDeth As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cFemaly As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator11 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tsChert As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsDethMin As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsDethMax As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ВыбратьToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents pSelect As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents pDethMin As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents pDethMax As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents pSelectD As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cSelectD As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator12 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ПоднятьОпуститьТрубуToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ПоднятьОпуститьКолодецToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents НазначитьОтметкуТрубеToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents НазначитьОтметкуКолодцуToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator13 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents pUpDown As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents pLevel As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cUpDown As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cLevel As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ВТаблицеВсеТрубыToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ВТаблицеВсеКолодцыToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents pSelectAll As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cSelectAll As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents pLevelPipe As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents НазначитьОтметкуСуществующейТрубыToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuView As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator15 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tsNewSelect As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents lblSelect As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents pSelAnalog As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cSelAnalog As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator16 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tscMark As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator17 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents КалькуляцияToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents УголПоворотаToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ПереименоватьКолодецToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents РедактироватьНаПрофилеToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripLabel4 As System.Windows.Forms.ToolStripLabel
    Friend WithEvents cmbAligment As System.Windows.Forms.ToolStripComboBox
    Friend WithEvents НазначитьТрассуToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
#End Region

End Class
