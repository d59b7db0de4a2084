<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class userControlFeatureSelecion
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.buttonSelectAll = New System.Windows.Forms.Button()
        Me.buttonDeselectAll = New System.Windows.Forms.Button()
        Me.CheckBoxOrigins = New System.Windows.Forms.CheckBox()
        Me.CheckBoxPlanes = New System.Windows.Forms.CheckBox()
        Me.CheckBoxAxes = New System.Windows.Forms.CheckBox()
        Me.CheckBoxPoints = New System.Windows.Forms.CheckBox()
        Me.CheckBoxCoordinateSystem = New System.Windows.Forms.CheckBox()
        Me.CheckBox2DSketches = New System.Windows.Forms.CheckBox()
        Me.CheckBox3DSketches = New System.Windows.Forms.CheckBox()
        Me.CheckBoxCurveThruPoints = New System.Windows.Forms.CheckBox()
        Me.CheckBoxCompositeCurve = New System.Windows.Forms.CheckBox()
        Me.CheckBoxHelixSpiral = New System.Windows.Forms.CheckBox()
        Me.flpFeatureSelections = New System.Windows.Forms.FlowLayoutPanel()
        Me.flpFeatureSelections.SuspendLayout()
        Me.SuspendLayout()
        '
        'buttonSelectAll
        '
        Me.buttonSelectAll.AutoSize = True
        Me.buttonSelectAll.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.buttonSelectAll.Location = New System.Drawing.Point(0, 275)
        Me.buttonSelectAll.Name = "buttonSelectAll"
        Me.buttonSelectAll.Size = New System.Drawing.Size(222, 25)
        Me.buttonSelectAll.TabIndex = 1
        Me.buttonSelectAll.Text = "Select All"
        Me.buttonSelectAll.UseVisualStyleBackColor = True
        '
        'buttonDeselectAll
        '
        Me.buttonDeselectAll.AutoSize = True
        Me.buttonDeselectAll.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.buttonDeselectAll.Location = New System.Drawing.Point(0, 250)
        Me.buttonDeselectAll.Name = "buttonDeselectAll"
        Me.buttonDeselectAll.Size = New System.Drawing.Size(222, 25)
        Me.buttonDeselectAll.TabIndex = 2
        Me.buttonDeselectAll.Text = "Deselect All"
        Me.buttonDeselectAll.UseVisualStyleBackColor = True
        '
        'CheckBoxOrigins
        '
        Me.CheckBoxOrigins.AutoSize = True
        Me.CheckBoxOrigins.Location = New System.Drawing.Point(3, 3)
        Me.CheckBoxOrigins.Name = "CheckBoxOrigins"
        Me.CheckBoxOrigins.Size = New System.Drawing.Size(64, 19)
        Me.CheckBoxOrigins.TabIndex = 0
        Me.CheckBoxOrigins.Tag = "1"
        Me.CheckBoxOrigins.Text = "Origins"
        Me.CheckBoxOrigins.UseVisualStyleBackColor = True
        '
        'CheckBoxPlanes
        '
        Me.CheckBoxPlanes.AutoSize = True
        Me.CheckBoxPlanes.Location = New System.Drawing.Point(3, 28)
        Me.CheckBoxPlanes.Name = "CheckBoxPlanes"
        Me.CheckBoxPlanes.Size = New System.Drawing.Size(60, 19)
        Me.CheckBoxPlanes.TabIndex = 1
        Me.CheckBoxPlanes.Tag = "2"
        Me.CheckBoxPlanes.Text = "Planes"
        Me.CheckBoxPlanes.UseVisualStyleBackColor = True
        '
        'CheckBoxAxes
        '
        Me.CheckBoxAxes.AutoSize = True
        Me.CheckBoxAxes.Location = New System.Drawing.Point(3, 53)
        Me.CheckBoxAxes.Name = "CheckBoxAxes"
        Me.CheckBoxAxes.Size = New System.Drawing.Size(51, 19)
        Me.CheckBoxAxes.TabIndex = 2
        Me.CheckBoxAxes.Tag = "4"
        Me.CheckBoxAxes.Text = "Axes"
        Me.CheckBoxAxes.UseVisualStyleBackColor = True
        '
        'CheckBoxPoints
        '
        Me.CheckBoxPoints.AutoSize = True
        Me.CheckBoxPoints.Location = New System.Drawing.Point(3, 78)
        Me.CheckBoxPoints.Name = "CheckBoxPoints"
        Me.CheckBoxPoints.Size = New System.Drawing.Size(59, 19)
        Me.CheckBoxPoints.TabIndex = 9
        Me.CheckBoxPoints.Tag = "8"
        Me.CheckBoxPoints.Text = "Points"
        Me.CheckBoxPoints.UseVisualStyleBackColor = True
        '
        'CheckBoxCoordinateSystem
        '
        Me.CheckBoxCoordinateSystem.AutoSize = True
        Me.CheckBoxCoordinateSystem.Location = New System.Drawing.Point(3, 103)
        Me.CheckBoxCoordinateSystem.Name = "CheckBoxCoordinateSystem"
        Me.CheckBoxCoordinateSystem.Size = New System.Drawing.Size(126, 19)
        Me.CheckBoxCoordinateSystem.TabIndex = 3
        Me.CheckBoxCoordinateSystem.Tag = "16"
        Me.CheckBoxCoordinateSystem.Text = "Coordinate System"
        Me.CheckBoxCoordinateSystem.UseVisualStyleBackColor = True
        '
        'CheckBox2DSketches
        '
        Me.CheckBox2DSketches.AutoSize = True
        Me.CheckBox2DSketches.Location = New System.Drawing.Point(3, 128)
        Me.CheckBox2DSketches.Name = "CheckBox2DSketches"
        Me.CheckBox2DSketches.Size = New System.Drawing.Size(89, 19)
        Me.CheckBox2DSketches.TabIndex = 5
        Me.CheckBox2DSketches.Tag = "32"
        Me.CheckBox2DSketches.Text = "2D Sketches"
        Me.CheckBox2DSketches.UseVisualStyleBackColor = True
        '
        'CheckBox3DSketches
        '
        Me.CheckBox3DSketches.AutoSize = True
        Me.CheckBox3DSketches.Location = New System.Drawing.Point(3, 153)
        Me.CheckBox3DSketches.Name = "CheckBox3DSketches"
        Me.CheckBox3DSketches.Size = New System.Drawing.Size(89, 19)
        Me.CheckBox3DSketches.TabIndex = 4
        Me.CheckBox3DSketches.Tag = "64"
        Me.CheckBox3DSketches.Text = "3D Sketches"
        Me.CheckBox3DSketches.UseVisualStyleBackColor = True
        '
        'CheckBoxCurveThruPoints
        '
        Me.CheckBoxCurveThruPoints.AutoSize = True
        Me.CheckBoxCurveThruPoints.Location = New System.Drawing.Point(3, 178)
        Me.CheckBoxCurveThruPoints.Name = "CheckBoxCurveThruPoints"
        Me.CheckBoxCurveThruPoints.Size = New System.Drawing.Size(120, 19)
        Me.CheckBoxCurveThruPoints.TabIndex = 6
        Me.CheckBoxCurveThruPoints.Tag = "128"
        Me.CheckBoxCurveThruPoints.Text = "Curve Thru Points"
        Me.CheckBoxCurveThruPoints.UseVisualStyleBackColor = True
        '
        'CheckBoxCompositeCurve
        '
        Me.CheckBoxCompositeCurve.AutoSize = True
        Me.CheckBoxCompositeCurve.Location = New System.Drawing.Point(3, 203)
        Me.CheckBoxCompositeCurve.Name = "CheckBoxCompositeCurve"
        Me.CheckBoxCompositeCurve.Size = New System.Drawing.Size(118, 19)
        Me.CheckBoxCompositeCurve.TabIndex = 7
        Me.CheckBoxCompositeCurve.Tag = "256"
        Me.CheckBoxCompositeCurve.Text = "Composite Curve"
        Me.CheckBoxCompositeCurve.UseVisualStyleBackColor = True
        '
        'CheckBoxHelixSpiral
        '
        Me.CheckBoxHelixSpiral.AutoSize = True
        Me.CheckBoxHelixSpiral.Location = New System.Drawing.Point(3, 228)
        Me.CheckBoxHelixSpiral.Name = "CheckBoxHelixSpiral"
        Me.CheckBoxHelixSpiral.Size = New System.Drawing.Size(87, 19)
        Me.CheckBoxHelixSpiral.TabIndex = 8
        Me.CheckBoxHelixSpiral.Tag = "512"
        Me.CheckBoxHelixSpiral.Text = "Helix/Spiral"
        Me.CheckBoxHelixSpiral.UseVisualStyleBackColor = True
        '
        'flpFeatureSelections
        '
        Me.flpFeatureSelections.AutoScroll = True
        Me.flpFeatureSelections.Controls.Add(Me.CheckBoxOrigins)
        Me.flpFeatureSelections.Controls.Add(Me.CheckBoxPlanes)
        Me.flpFeatureSelections.Controls.Add(Me.CheckBoxAxes)
        Me.flpFeatureSelections.Controls.Add(Me.CheckBoxPoints)
        Me.flpFeatureSelections.Controls.Add(Me.CheckBoxCoordinateSystem)
        Me.flpFeatureSelections.Controls.Add(Me.CheckBox2DSketches)
        Me.flpFeatureSelections.Controls.Add(Me.CheckBox3DSketches)
        Me.flpFeatureSelections.Controls.Add(Me.CheckBoxCurveThruPoints)
        Me.flpFeatureSelections.Controls.Add(Me.CheckBoxCompositeCurve)
        Me.flpFeatureSelections.Controls.Add(Me.CheckBoxHelixSpiral)
        Me.flpFeatureSelections.Dock = System.Windows.Forms.DockStyle.Fill
        Me.flpFeatureSelections.FlowDirection = System.Windows.Forms.FlowDirection.TopDown
        Me.flpFeatureSelections.Location = New System.Drawing.Point(0, 0)
        Me.flpFeatureSelections.Name = "flpFeatureSelections"
        Me.flpFeatureSelections.Size = New System.Drawing.Size(222, 300)
        Me.flpFeatureSelections.TabIndex = 5
        '
        'userControlFeatureSelecion
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoSize = True
        Me.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.Controls.Add(Me.buttonDeselectAll)
        Me.Controls.Add(Me.buttonSelectAll)
        Me.Controls.Add(Me.flpFeatureSelections)
        Me.Name = "userControlFeatureSelecion"
        Me.Size = New System.Drawing.Size(222, 300)
        Me.flpFeatureSelections.ResumeLayout(False)
        Me.flpFeatureSelections.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents buttonSelectAll As Button
    Friend WithEvents buttonDeselectAll As Button
    Friend WithEvents flpFeatureSelections As FlowLayoutPanel
    Friend WithEvents CheckBoxOrigins As CheckBox
    Friend WithEvents CheckBoxPlanes As CheckBox
    Friend WithEvents CheckBoxAxes As CheckBox
    Friend WithEvents CheckBoxCoordinateSystem As CheckBox
    Friend WithEvents CheckBox3DSketches As CheckBox
    Friend WithEvents CheckBox2DSketches As CheckBox
    Friend WithEvents CheckBoxCurveThruPoints As CheckBox
    Friend WithEvents CheckBoxCompositeCurve As CheckBox
    Friend WithEvents CheckBoxHelixSpiral As CheckBox
    Friend WithEvents CheckBoxPoints As CheckBox
End Class
