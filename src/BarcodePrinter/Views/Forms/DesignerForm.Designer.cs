namespace BarcodePrinter.Views.Forms
{
    partial class DesignerForm
    {
        private System.ComponentModel.IContainer components = null;

        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Windows Form Designer generated code

        private void InitializeComponent()
        {
            this.PreviewPanel = new System.Windows.Forms.Panel();
            this.label1 = new System.Windows.Forms.Label();
            this.revertButton = new System.Windows.Forms.Button();
            this.saveButton = new System.Windows.Forms.Button();
            this.PropertiesPanel = new System.Windows.Forms.Panel();
            this.labellistComboBox = new System.Windows.Forms.ComboBox();
            this.labeltypeLabel = new System.Windows.Forms.Label();
            this.propertyGridLabelEditor = new System.Windows.Forms.PropertyGrid();
            this.label3 = new System.Windows.Forms.Label();
            this.newLayoutButton = new System.Windows.Forms.Button();
            this.loadFormatButton = new System.Windows.Forms.Button();
            this.zoomSlider = new System.Windows.Forms.TrackBar();
            this.zoomValue = new System.Windows.Forms.Label();
            this.PropertiesPanel.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.zoomSlider)).BeginInit();
            this.SuspendLayout();
            // 
            // PreviewPanel
            // 
            this.PreviewPanel.AutoScroll = true;
            this.PreviewPanel.BackColor = System.Drawing.Color.Transparent;
            this.PreviewPanel.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.PreviewPanel.Location = new System.Drawing.Point(318, 47);
            this.PreviewPanel.Name = "PreviewPanel";
            this.PreviewPanel.Size = new System.Drawing.Size(380, 241);
            this.PreviewPanel.TabIndex = 7;
            // 
            // label1
            // 
            this.label1.AutoSize = true;
            this.label1.Font = new System.Drawing.Font("Microsoft Sans Serif", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.label1.ForeColor = System.Drawing.Color.White;
            this.label1.Location = new System.Drawing.Point(464, 12);
            this.label1.Name = "label1";
            this.label1.Size = new System.Drawing.Size(42, 15);
            this.label1.TabIndex = 115;
            this.label1.Text = "Zoom:";
            // 
            // revertButton
            // 
            this.revertButton.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)));
            this.revertButton.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.revertButton.FlatStyle = System.Windows.Forms.FlatStyle.System;
            this.revertButton.Font = new System.Drawing.Font("Microsoft Sans Serif", 9.75F);
            this.revertButton.Location = new System.Drawing.Point(500, 294);
            this.revertButton.Name = "revertButton";
            this.revertButton.Size = new System.Drawing.Size(96, 32);
            this.revertButton.TabIndex = 117;
            this.revertButton.Text = "&Revert";
            this.revertButton.UseVisualStyleBackColor = false;
            this.revertButton.Click += new System.EventHandler(this.revertButton_Click);
            // 
            // saveButton
            // 
            this.saveButton.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)));
            this.saveButton.FlatStyle = System.Windows.Forms.FlatStyle.System;
            this.saveButton.Font = new System.Drawing.Font("Microsoft Sans Serif", 9.75F);
            this.saveButton.Location = new System.Drawing.Point(602, 294);
            this.saveButton.Name = "saveButton";
            this.saveButton.Size = new System.Drawing.Size(96, 32);
            this.saveButton.TabIndex = 116;
            this.saveButton.Text = "&Save";
            this.saveButton.UseVisualStyleBackColor = false;
            this.saveButton.Click += new System.EventHandler(this.saveButton_Click);
            // 
            // PropertiesPanel
            // 
            this.PropertiesPanel.BackColor = System.Drawing.Color.Transparent;
            this.PropertiesPanel.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.PropertiesPanel.Controls.Add(this.labellistComboBox);
            this.PropertiesPanel.Controls.Add(this.labeltypeLabel);
            this.PropertiesPanel.Controls.Add(this.propertyGridLabelEditor);
            this.PropertiesPanel.Controls.Add(this.label3);
            this.PropertiesPanel.Location = new System.Drawing.Point(12, 47);
            this.PropertiesPanel.Name = "PropertiesPanel";
            this.PropertiesPanel.Size = new System.Drawing.Size(300, 241);
            this.PropertiesPanel.TabIndex = 8;
            // 
            // labellistComboBox
            // 
            this.labellistComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.labellistComboBox.Font = new System.Drawing.Font("Microsoft Sans Serif", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.labellistComboBox.FormattingEnabled = true;
            this.labellistComboBox.Location = new System.Drawing.Point(101, 11);
            this.labellistComboBox.Name = "labellistComboBox";
            this.labellistComboBox.Size = new System.Drawing.Size(133, 23);
            this.labellistComboBox.TabIndex = 126;
            this.labellistComboBox.SelectedIndexChanged += new System.EventHandler(this.labellistComboBox_SelectedIndexChanged);
            // 
            // labeltypeLabel
            // 
            this.labeltypeLabel.Font = new System.Drawing.Font("Microsoft Sans Serif", 9.75F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.labeltypeLabel.ForeColor = System.Drawing.Color.White;
            this.labeltypeLabel.Location = new System.Drawing.Point(9, 48);
            this.labeltypeLabel.Name = "labeltypeLabel";
            this.labeltypeLabel.Size = new System.Drawing.Size(86, 15);
            this.labeltypeLabel.TabIndex = 127;
            this.labeltypeLabel.Text = "Label Type";
            // 
            // propertyGridLabelEditor
            // 
            this.propertyGridLabelEditor.HelpVisible = false;
            this.propertyGridLabelEditor.Location = new System.Drawing.Point(12, 68);
            this.propertyGridLabelEditor.Name = "propertyGridLabelEditor";
            this.propertyGridLabelEditor.PropertySort = System.Windows.Forms.PropertySort.Categorized;
            this.propertyGridLabelEditor.Size = new System.Drawing.Size(273, 160);
            this.propertyGridLabelEditor.TabIndex = 125;
            this.propertyGridLabelEditor.ToolbarVisible = false;
            this.propertyGridLabelEditor.Site = new BarcodePrinter.Helpers.PropertyGridSite(this.propertyGridLabelEditor);
            this.propertyGridLabelEditor.PropertyValueChanged += new System.Windows.Forms.PropertyValueChangedEventHandler(this.propertyGridLabelEditor_PropertyValueChanged);
            // 
            // label3
            // 
            this.label3.AutoSize = true;
            this.label3.Font = new System.Drawing.Font("Microsoft Sans Serif", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.label3.ForeColor = System.Drawing.Color.White;
            this.label3.Location = new System.Drawing.Point(9, 14);
            this.label3.Name = "label3";
            this.label3.Size = new System.Drawing.Size(86, 15);
            this.label3.TabIndex = 118;
            this.label3.Text = "Choose Label:";
            // 
            // newLayoutButton
            // 
            this.newLayoutButton.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)));
            this.newLayoutButton.FlatStyle = System.Windows.Forms.FlatStyle.System;
            this.newLayoutButton.Font = new System.Drawing.Font("Microsoft Sans Serif", 9.75F);
            this.newLayoutButton.Location = new System.Drawing.Point(114, 294);
            this.newLayoutButton.Name = "newLayoutButton";
            this.newLayoutButton.Size = new System.Drawing.Size(96, 32);
            this.newLayoutButton.TabIndex = 119;
            this.newLayoutButton.Text = "&New Layout";
            this.newLayoutButton.UseVisualStyleBackColor = false;
            this.newLayoutButton.Click += new System.EventHandler(this.newLayoutButton_Click);
            // 
            // loadFormatButton
            // 
            this.loadFormatButton.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)));
            this.loadFormatButton.FlatStyle = System.Windows.Forms.FlatStyle.System;
            this.loadFormatButton.Font = new System.Drawing.Font("Microsoft Sans Serif", 9.75F);
            this.loadFormatButton.Location = new System.Drawing.Point(12, 294);
            this.loadFormatButton.Name = "loadFormatButton";
            this.loadFormatButton.Size = new System.Drawing.Size(96, 32);
            this.loadFormatButton.TabIndex = 118;
            this.loadFormatButton.Text = "Load Format";
            this.loadFormatButton.UseVisualStyleBackColor = false;
            this.loadFormatButton.Click += new System.EventHandler(this.loadFormatButton_Click);
            // 
            // zoomSlider
            // 
            this.zoomSlider.LargeChange = 100;
            this.zoomSlider.Location = new System.Drawing.Point(500, 12);
            this.zoomSlider.Maximum = 500;
            this.zoomSlider.Minimum = 100;
            this.zoomSlider.Name = "zoomSlider";
            this.zoomSlider.Size = new System.Drawing.Size(198, 45);
            this.zoomSlider.SmallChange = 50;
            this.zoomSlider.TabIndex = 122;
            this.zoomSlider.Value = 100;
            this.zoomSlider.Scroll += new System.EventHandler(this.zoomSlider_Scroll);
            // 
            // zoomValue
            // 
            this.zoomValue.AutoSize = true;
            this.zoomValue.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.zoomValue.ForeColor = System.Drawing.Color.White;
            this.zoomValue.Location = new System.Drawing.Point(315, 31);
            this.zoomValue.Name = "zoomValue";
            this.zoomValue.Size = new System.Drawing.Size(33, 13);
            this.zoomValue.TabIndex = 123;
            this.zoomValue.Text = "100%";
            // 
            // DesignerForm
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(64)))), ((int)(((byte)(64)))), ((int)(((byte)(64)))));
            this.ClientSize = new System.Drawing.Size(713, 338);
            this.Controls.Add(this.zoomValue);
            this.Controls.Add(this.newLayoutButton);
            this.Controls.Add(this.loadFormatButton);
            this.Controls.Add(this.PropertiesPanel);
            this.Controls.Add(this.revertButton);
            this.Controls.Add(this.saveButton);
            this.Controls.Add(this.label1);
            this.Controls.Add(this.PreviewPanel);
            this.Controls.Add(this.zoomSlider);
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "DesignerForm";
            this.Text = "Designer";
            this.FormClosing += new System.Windows.Forms.FormClosingEventHandler(this.DesignerForm_FormClosing);
            this.Load += new System.EventHandler(this.DesignerForm_Load);
            this.PropertiesPanel.ResumeLayout(false);
            this.PropertiesPanel.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.zoomSlider)).EndInit();
            this.ResumeLayout(false);
            this.PerformLayout();
        }

        #endregion

        private System.Windows.Forms.Panel PreviewPanel;
        private System.Windows.Forms.Label label1;
        private System.Windows.Forms.Button revertButton;
        private System.Windows.Forms.Button saveButton;
        private System.Windows.Forms.Panel PropertiesPanel;
        private System.Windows.Forms.Label label3;
        private System.Windows.Forms.ComboBox labellistComboBox;
        private System.Windows.Forms.Label labeltypeLabel;
        private System.Windows.Forms.PropertyGrid propertyGridLabelEditor;
        private System.Windows.Forms.Button newLayoutButton;
        private System.Windows.Forms.Button loadFormatButton;
        private System.Windows.Forms.TrackBar zoomSlider;
        private System.Windows.Forms.Label zoomValue;
    }
}
