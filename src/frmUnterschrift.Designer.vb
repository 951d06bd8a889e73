<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmUnterschrift
    Inherits System.Windows.Forms.Form

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    <System.Diagnostics.DebuggerNonUserCode()> _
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
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmUnterschrift))
        Me.TimerStart = New System.Windows.Forms.Timer(Me.components)
        Me.TimerBestätigung = New System.Windows.Forms.Timer(Me.components)
        Me.TimerAbbruch = New System.Windows.Forms.Timer(Me.components)
        Me.SuspendLayout()
        '
        'TimerStart
        '
        Me.TimerStart.Interval = 1000
        '
        'TimerBestätigung
        '
        Me.TimerBestätigung.Interval = 1000
        '
        'TimerAbbruch
        '
        Me.TimerAbbruch.Interval = 500
        '
        'frmUnterschrift
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(638, 389)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmUnterschrift"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Unterschrift"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents TimerStart As System.Windows.Forms.Timer
    Friend WithEvents TimerBestätigung As System.Windows.Forms.Timer
    Friend WithEvents TimerAbbruch As System.Windows.Forms.Timer

End Class
