/*
 * Edits a barcode label layout. The form loads a named format pack into a BarcodeLabelVM and
 * places one control per label model on a BarcodeLayoutControl panel. The user changes each label
 * through the property grid or by dragging and resizing its control with the mouse.
 * SetBarcodeFormat is the one rebuild path: it runs on load, after loading a file, after creating
 * a new layout and on revert, and FormatPack must be set before it. The chosen model
 * (_selectedLabel) and its control (_selectedControl) are shared by the grid, the mouse handlers
 * and the panel's Paint handler that draws the selection frame. Zoom rescales the models in
 * memory, and saving returns them to scale 1 before writing JSON under the Formats folder.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.IO;
using System.Linq;
using System.Linq.Expressions;
using System.Windows.Forms;
using BarcodePrinter.Enums;
using BarcodePrinter.Helpers;
using BarcodePrinter.Models;
using BarcodePrinter.ViewModels;
using Cobainsoft.Windows.Forms;

namespace BarcodePrinter.Views.Forms
{
    public partial class DesignerForm : Form
    {
        /// <summary>
        /// Replaced by a new instance on every SetBarcodeFormat call, so handlers must reach its
        /// panel through this field rather than keep an older reference.
        /// </summary>
        private BarcodeLayoutControl _barcodeLayoutControl;

        /// <summary>
        /// Also assigned directly in SetBarcodeFormat, which bypasses the property setter, so a
        /// reload raises no PropertyChanged.
        /// </summary>
        private BarcodeLabelVM _barcodeLabelVm;
        /// <summary>
        /// Set by grid edits, mouse moves, opening a context menu and creating a layout. Cleared by
        /// revert and by a successful save. While true, the close, load and revert actions ask for
        /// confirmation.
        /// </summary>
        public bool HasChanges;
        /// <summary>
        /// Set only after a successful save, when the saved format is or is made the user's
        /// default. It also suppresses the close prompt.
        /// </summary>
        public bool RestartFlag;
        /// <summary>
        /// Name of the format pack that SetBarcodeFormat loads. It starts as the user's default and
        /// changes on load, new layout and save.
        /// </summary>
        public string FormatPack;

        /// <summary>
        /// Set by revertButton_Click and consumed by the next FormClosing, which it cancels once.
        /// </summary>
        private bool _revertFlag;
        /// <summary>
        /// Set once a new layout is written, so saving under a name other than the default does not
        /// force the Save As dialog.
        /// </summary>
        private bool _isNewLayout;

        public event PropertyChangedEventHandler PropertyChanged;

        /// <summary>
        /// Gets the property name from the expression through Utilities.Name and raises
        /// PropertyChanged only when there is at least one subscriber.
        /// </summary>
        protected void OnPropertyChanged(Expression<Func<object>> property)
        {
            var name = Utilities.Name(property);
            if (PropertyChanged != null)
                PropertyChanged(this, new PropertyChangedEventArgs(name));
        }

        public BarcodeLabelVM BarcodeLabelVm
        {
            get { return _barcodeLabelVm; }
            set
            {
                // Assigning the same instance again does nothing and raises no event.
                if (_barcodeLabelVm == value) return;
                _barcodeLabelVm = value;

                OnPropertyChanged(() => BarcodeLabelVm);
            }
        }

        /// <summary>
        /// The save button starts disabled and is enabled only by an edit. The zoom starts at 100,
        /// which is scale 1.0.
        /// </summary>
        public DesignerForm()
        {
            InitializeComponent();
            _revertFlag = false;
            _isNewLayout = false;
            _mouseResize = false;
            HasChanges = false;
            RestartFlag = false;
            saveButton.Enabled = false;
            zoomSlider.Value = 100;
        }

        private void DesignerForm_Load(object sender, EventArgs e)
        {
            // The default format comes from user settings. It must be stored before
            // SetBarcodeFormat, which reads FormatPack.
            FormatPack = UserSettings.Instance.Format;
            SetBarcodeFormat();
        }

        /// <summary>
        /// The label model shown in the property grid. It is found by LabelType, and its control is
        /// found by name.
        /// </summary>
        private BaseBarcodeLabelModel _selectedLabel;
        /// <summary>
        /// The control that the mouse handlers act on and that PreviewPanelOnPaint frames. When it
        /// is null, nothing is selected.
        /// </summary>
        private Control _selectedControl;
        /// <summary>
        /// Cursor position, in the pressed control's own coordinates, against which mouse-move
        /// deltas are measured.
        /// </summary>
        private Point _lastCursorPosition;

        private void DesignerForm_FormClosing(object sender, FormClosingEventArgs e)
        {
            // revertButton has DialogResult.Cancel, so on a modal form its click also starts a
            // close. This flag swallows that one close so the reverted layout stays open. A
            // declined revert leaves the flag unset, so that close reaches the prompt below.
            if (_revertFlag)
            {
                _revertFlag = false;
                e.Cancel = true;
                return;
            }
            // ask if user wants to close
            if (HasChanges && !RestartFlag && MessageBox.Show("Cancel changes?", "Confirm Box", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) == DialogResult.No)
            {
                // The prompt defaults to No, and No keeps the form open. After a save HasChanges
                // is false, so no prompt appears.
                e.Cancel = true;
            }
        }

        #region Life Cycle

        /// <summary>
        /// Reacts to a grid edit of _selectedLabel. Out-of-range values are written back to the
        /// model from e.OldValue. A rejected Location returns early, skipping the change flag and
        /// the repaint, while the other checks fall through and still mark the form changed.
        /// </summary>
        private void propertyGridLabelEditor_PropertyValueChanged(object s, PropertyValueChangedEventArgs e)
        {
            var changedProperty = e.ChangedItem.Label;
            if (changedProperty == null)
                return;
            // The search is by name and not recursive, so only direct children of the layout panel
            // match. Barcode controls are renamed "Barcode" for this reason.
            var control = _barcodeLayoutControl
                .panel
                .Controls
                .Find(_selectedLabel.Name, false)
                .FirstOrDefault();
            if (control == null)
                return;

            if (changedProperty.Equals("TextAlignment"))
            {
                // Maps the horizontal choice onto the top row of ContentAlignment: Left gives
                // TopLeft, Center gives TopCenter, anything else gives TopRight. The control is
                // cast to Label, so this property must only exist on text labels.
                var contentAlignment = (HorizontalAlignment)e.ChangedItem.Value == HorizontalAlignment.Left ? ContentAlignment.TopLeft : (HorizontalAlignment)e.ChangedItem.Value == HorizontalAlignment.Center ? ContentAlignment.TopCenter : ContentAlignment.TopRight;

                ((Label)control).TextAlign = contentAlignment;
            }
            else if (changedProperty.Equals("Location"))
            {
                var point = control.Location;
                // The valid range keeps a 2 px margin at the right and bottom. Example: a 200x100
                // panel with a 50x20 control allows X from 0 to 148 and Y from 0 to 78, and
                // neither may be below the layout control's own Left or Top.
                var width = _barcodeLayoutControl.panel.Width - control.Width - 2;
                var height = _barcodeLayoutControl.panel.Height - control.Height - 2;
                if (point.X < _barcodeLayoutControl.Left || point.X > width || point.X < 0)
                {
                    _selectedLabel.Location = (Point)e.OldValue;
                    return;
                }
                if (point.Y < _barcodeLayoutControl.Top || point.Y > height || point.Y < 0)
                {
                    _selectedLabel.Location = (Point)e.OldValue;
                    return;
                }
            }
            else if (changedProperty.Equals("Width"))
            {
                // A width or height larger than the whole panel is rejected. Values that fit but
                // overflow the panel edge are not checked here.
                if ((Int32)e.ChangedItem.Value > _barcodeLayoutControl.panel.Width)
                {
                    _selectedLabel.Width = (Int32)e.OldValue;
                }
            }
            else if (changedProperty.Equals("Height"))
            {
                if ((Int32)e.ChangedItem.Value > _barcodeLayoutControl.panel.Height)
                {
                    _selectedLabel.Height = (Int32)e.OldValue;
                }
            }
            else if (changedProperty.Equals("Size"))
            {
                // Any Size above 500 is rolled back to its previous value.
                if ((float)e.ChangedItem.Value > 500)
                {
                    _selectedLabel.Size = (float)e.OldValue;
                }
            }
            propertyGridLabelEditor.Refresh();
            HasChanges = true;
            saveButton.Enabled = true;
            _barcodeLayoutControl.panel.Refresh();
        }

        private void labellistComboBox_SelectedIndexChanged(object sender, EventArgs e)
        {
            // SelectedValue is null while the list is being rebound, because LoadLabelListComboBox
            // sets DataSource to null first.
            if (labellistComboBox.SelectedValue == null)
                return;
            SetPropertyGridValues();
        }

        /// <summary>
        /// Attached to the layout panel's Paint event in LoadBarcodeLayout, so every panel Refresh
        /// redraws the selection frame. Any exception during painting is ignored.
        /// </summary>
        private void PreviewPanelOnPaint(object sender, PaintEventArgs e)
        {
            try
            {
                // With no selection, this draws an empty rectangle with no border style, which
                // leaves nothing visible.
                if (_selectedControl == null)
                    ControlPaint.DrawBorder(
                        e.Graphics,
                        new Rectangle(),
                        Color.White,
                        ButtonBorderStyle.None);
                else
                {
                    if (_barcodeLayoutControl.panel == null)
                        return;
                    // The selected control's bounds are in its parent's coordinates. They are
                    // converted to screen coordinates and then into the panel's client
                    // coordinates, so the frame stays correct even if the parent is not the panel.
                    var controlBounds = _barcodeLayoutControl.panel.RectangleToClient(
                        _selectedControl.Parent.RectangleToScreen(_selectedControl.Bounds));
                    HighlightSelectedControl(e.Graphics, controlBounds);
                }
            }
            catch { }
        }

        private void zoomSlider_Scroll(object sender, EventArgs e)
        {
            // Scrolling before a format is loaded is ignored.
            if (_barcodeLayoutControl == null || BarcodeLabelVm == null)
                return;
            RefreshPanelZoom();
        }
        #endregion

        #region Controls
        private void SetBarcodeFormat()
        {
            // The order matters. The view model is loaded from FormatPack, the layout control is
            // created and loaded, and then its panel is emptied so AddEditableBarcodeLabel's
            // duplicate check does not skip the controls.
            _barcodeLabelVm = new BarcodeLabelVM(FormatPack);
            _barcodeLayoutControl = new BarcodeLayoutControl
            {
                BarcodeLabelVM = BarcodeLabelVm
            };
            _barcodeLayoutControl.Load();
            _barcodeLayoutControl.panel.Controls.Clear();

            LoadLabelListComboBox();

            LoadBarcodeLayout();
            SetSelectedControl(null);
            // The zoom returns to 100%, and RefreshPanelZoom brings the models to scale 1.0 unless
            // the pack already has that scale, in which case it only relays out the panel.
            zoomSlider.Value = 100;
            zoomValue.Text = zoomSlider.Value + "%";
            RefreshPanelZoom();
        }
        #endregion

        private void LoadLabelListComboBox()
        {

            // Items cannot be cleared while a DataSource is bound, so the binding is dropped
            // first.
            labellistComboBox.DataSource = null;
            labellistComboBox.Items.Clear();

            // One entry per label model. Each LabelType enum value is paired with the text of its
            // DescriptionAttribute and sorted by enum value.
            var list = BarcodeLabelVm.BarcodeFormatPack.BaseBarcodeLabelModelList.Select(o=> o.LabelType).ToList();
            labellistComboBox.DisplayMember = "Description";
            labellistComboBox.ValueMember = "Value";
            labellistComboBox.DataSource = list
                .Cast<Enum>()
                .Select(value => new { (Attribute.GetCustomAttribute(value.GetType().GetField(value.ToString()), typeof(DescriptionAttribute)) as DescriptionAttribute).Description, value })
                .OrderBy(item => item.value)
                .ToList();
            labellistComboBox.Refresh();
        }

        private void LoadBarcodeLayout()
        {
            // Each model's control is looked up by label type and added. Controls already on the
            // panel are skipped.
            foreach (var baseBarcodeLabelModel in BarcodeLabelVm.BarcodeFormatPack.BaseBarcodeLabelModelList)
            {
                AddEditableBarcodeLabel(GetBarcodeControl(baseBarcodeLabelModel.LabelType));
            }
            // A new panel exists after each reload, so attaching the handler here hooks it to that
            // panel once.
            _barcodeLayoutControl.panel.Paint += PreviewPanelOnPaint;
            PreviewPanel.Controls.Clear();
            PreviewPanel.Controls.Add(_barcodeLayoutControl);
        }

        /// <summary>
        /// Draws a dotted frame 4 px outside the control and four 8x8 handles centred on the
        /// midpoints of its edges. Example: bounds (10,10,40,20) inflate to (6,6,48,28). The first
        /// square starts at (2,2), centred on the corner (6,6), and moving it by half the width
        /// puts it on the top midpoint (30,6).
        /// </summary>
        private void HighlightSelectedControl(Graphics g, Rectangle rectangle)
        {
            var roundedRectangleCorner = 4;
            var resizers = new List<Rectangle>();

            rectangle.Inflate(roundedRectangleCorner, roundedRectangleCorner);

            ControlPaint.DrawBorder(g, rectangle, Color.Black, ButtonBorderStyle.Dotted);

            var resizer = new Rectangle(rectangle.Left - roundedRectangleCorner, rectangle.Top - roundedRectangleCorner, 2 * roundedRectangleCorner, 2 * roundedRectangleCorner);
            resizer.Offset(rectangle.Width / 2, 0);
            resizers.Add(resizer);
            // Each step moves to the next corner and then half an edge along. The handles land at
            // the top, right, bottom and left midpoints, in that order.
            resizer.Offset(rectangle.Width / 2, 0);
            resizer.Offset(0, rectangle.Height / 2);
            resizers.Add(resizer);
            resizer.Offset(0, rectangle.Height / 2);
            resizer.Offset(-rectangle.Width / 2, 0);
            resizers.Add(resizer);
            resizer.Offset(-rectangle.Width / 2, 0);
            resizer.Offset(0, -rectangle.Height / 2);
            resizers.Add(resizer);
            g.FillRectangles(Brushes.DarkGreen, resizers.ToArray());
            g.DrawRectangles(Pens.Black, resizers.ToArray());
        }

        private Control GetBarcodeControl(BarcodePrinter.Enums.LabelEnum labelEnum)
        {
            Control control;
            if (labelEnum == LabelEnum.Barcode)
            {
                // The barcode control is found by its runtime type and renamed "Barcode", so the
                // grid's name lookup and the combo's Enum.Parse can match it like any other label.
                control = BarcodeLabelVm.LabelControlList.Where(l => l.GetType() == typeof(BarcodeControl)).Select(l => l).SingleOrDefault();
                control.Name = "Barcode";
            }
            else
            {
                // Other labels match when the control name equals the enum name. SingleOrDefault
                // returns null when nothing matches and throws when more than one does.
                control = BarcodeLabelVm.LabelControlList.Where(l => l.Name == labelEnum.ToString()).Select(l => l).SingleOrDefault();
            }
            return control;
        }

        #region Label Editing
        private void AddEditableBarcodeLabel(Control control)
        {
            //if already exists, do nothing
            if (_barcodeLayoutControl.panel.Controls.Contains(control)) return;

            // "Remove" hides the model by setting Visible to false rather than deleting it, then
            // clears the selection.
            var contextMenu = new ContextMenu();
            contextMenu.MenuItems.Add("Remove",
                delegate(object sender, EventArgs args)
                {
                    _selectedLabel.Visible = false;
                    propertyGridLabelEditor.Refresh();
                    SetSelectedControl(null);
                });

            // Menu items show only when the menu opens on the selected control. Opening the menu
            // already counts as a change and enables saving.
            contextMenu.Popup += delegate(object sender, EventArgs args)
            {
                foreach (MenuItem item in ((ContextMenu)sender).MenuItems)
                {
                    item.Visible = _selectedControl != null && _selectedControl == ((ContextMenu)sender).SourceControl;
                }
                HasChanges = true;
                saveButton.Enabled = true;
            };

            control.ContextMenu = contextMenu;
            control.MouseDown += selectedcontrol_OnMouseDown;
            control.MouseUp += selectedcontrol_OnMouseUp;
            control.MouseMove += selectedcontrol_OnMouseMove;
            // A right-click shows the menu only on the selected control, and never on the barcode,
            // so the barcode cannot be removed this way.
            control.MouseClick += delegate(object sender, MouseEventArgs args)
            {
                if (_selectedControl == null) return;
                if ((Control)sender != _selectedControl) return;
                if (((Control)sender).Name.ToLower().Equals("barcode"))
                    return;
                if (args.Button.Equals(MouseButtons.Right))
                    ((Control)sender).ContextMenu.Show((Control)sender, args.Location);
            };
            // Double-clicking the selected control deselects it. Otherwise the control becomes
            // selected, the combo is moved to its label type, and the grid is loaded for it.
            // Setting the combo also raises SelectedIndexChanged, which loads the grid as well.
            control.DoubleClick += delegate (object o, EventArgs args)
            {
                if (_selectedControl == (Control)o)
                {
                    SetSelectedControl(null);
                    return;
                }
                SetSelectedControl((Control)o);
                if (((Control)o).GetType() == typeof(BarcodeControl))
                {
                    labellistComboBox.SelectedValue = LabelEnum.Barcode;
                }
                else
                {
                    labellistComboBox.SelectedValue = (LabelEnum)Enum.Parse(typeof(LabelEnum), _selectedControl.Name);
                }
                SetPropertyGridValues();
            };

            _barcodeLayoutControl.panel.Controls.Add(control);
            control.BringToFront();
            // The barcode is brought to the front a second time. Since controls are added in list
            // order, it ends above any label added before it.
            if (control.GetType() == typeof(BarcodeControl))
                control.BringToFront();
            control.Invalidate();
        }

        private void RefreshLayout()
        {
            // The panel takes the format's size and is centred in PreviewPanel using integer
            // division. Example: a 200x100 panel in the 380x241 preview gets Left 90 and Top 70. A
            // panel larger than the preview gets negative offsets.
            _barcodeLayoutControl.panel.Width = BarcodeLabelVm.BarcodeFormatPack.PanelModel.Width;
            _barcodeLayoutControl.panel.Height = BarcodeLabelVm.BarcodeFormatPack.PanelModel.Height;
            _barcodeLayoutControl.panel.Left = (PreviewPanel.Width / 2) - (_barcodeLayoutControl.panel.Width / 2);
            _barcodeLayoutControl.panel.Top = (PreviewPanel.Height / 2) - (_barcodeLayoutControl.panel.Height / 2);
            _barcodeLayoutControl.panel.Invalidate();

            propertyGridLabelEditor.Refresh();
        }

        private void RefreshPanelZoom()
        {
            var value = zoomSlider.Value;
            // The slider runs from 100 to 500, so the scale goes from 1.0 to 5.0 in steps of 0.5.
            var scale = value / 100.0;
            if (scale == _barcodeLabelVm.BarcodeFormatPack.Scale)
            {
                RefreshLayout();
                return;
            }
            // ScaleLabelModelListDown runs while Scale still holds the old factor, and
            // ScaleLabelModelListUp runs after it holds the new one. Swapping these steps would
            // scale the models with the wrong factor.
            this._barcodeLayoutControl.BarcodeLabelVM.ScaleLabelModelListDown(_barcodeLabelVm.BarcodeFormatPack.BaseBarcodeLabelModelList);
            _barcodeLabelVm.BarcodeFormatPack.Scale = scale;
            this._barcodeLayoutControl.BarcodeLabelVM.ScaleLabelModelListUp(_barcodeLabelVm.BarcodeFormatPack.BaseBarcodeLabelModelList);
            zoomValue.Text = zoomSlider.Value + "%";
            RefreshLayout();
        }
        #endregion

        private void SetPropertyGridValues()
        {
            // The combo value is parsed back into LabelEnum and matched by LabelType. A type that
            // is on more than one model makes SingleOrDefault throw.
            _selectedLabel = BarcodeLabelVm.BarcodeFormatPack.BaseBarcodeLabelModelList.SingleOrDefault(i => i.LabelType == (LabelEnum)Enum.Parse(typeof(LabelEnum), labellistComboBox.SelectedValue.ToString()));
            if (_selectedLabel == null)
                return;
            labeltypeLabel.Text = _selectedLabel.Name;
            propertyGridLabelEditor.SelectedObject = _selectedLabel;
            // A hidden (removed) label still shows in the grid, so it can be made visible again,
            // but no control is framed for it.
            if (BarcodeLabelVm.BarcodeFormatPack.BaseBarcodeLabelModelList.Where(label => label.LabelType == _selectedLabel.LabelType && !label.Visible).Select(label => label).Any())
            {
                SetSelectedControl(null);
                return;
            }
            SetSelectedControl(GetBarcodeControl(_selectedLabel.LabelType));
        }

        private void SetSelectedControl(Control control)
        {
            // The panel Refresh triggers PreviewPanelOnPaint, which draws or clears the frame for
            // the new selection.
            _selectedControl = control;
            if (_selectedControl != null)
            {
                labeltypeLabel.Text = _selectedControl.Name;
            }
            _barcodeLayoutControl.panel.Refresh();
        }

        #region Buttons
        private void loadFormatButton_Click(object sender, EventArgs e)
        {
            // The prompt defaults to No, and answering No keeps the current edits.
            if (HasChanges && MessageBox.Show("Changes were already made! Continue loading format?", "Confirm Box", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) == DialogResult.No)
                return;
            using (var dialog = new OpenFileDialog { Filter = @"Json File (*.json)| *.json", CheckFileExists = true, InitialDirectory = Application.StartupPath + @"\Formats\" })
            {
                if (dialog.ShowDialog() != DialogResult.OK)
                {
                    return;
                }

                // Only the file name without extension is kept. The pack is then loaded by that
                // name, and if PopulateLabels returns null the current layout is left unchanged.
                var filename = Path.GetFileNameWithoutExtension(dialog.FileName);
                if (new BarcodeFormatPack(filename).PopulateLabels() == null)
                {
                    MessageBox.Show("Barcode Format file selected is either missing or corrupted. Application is now closing.", "Barcode Software Error", MessageBoxButtons.OK, MessageBoxIcon.Error);
                    return;
                }
                FormatPack = filename;

                SetBarcodeFormat();
            }
        }

        /// <summary>
        /// A new layout is built from the "Sample" pack, gets the entered name and size, and is
        /// written to the Formats folder. Only after a successful write is it loaded for editing.
        /// </summary>
        private void newLayoutButton_Click(object sender, EventArgs e)
        {
            var newLayoutForm = new NewLayoutForm();
            newLayoutForm.ShowDialog();
            if (newLayoutForm.Save)
            {
                var newFormat = new BarcodeFormatPack("Sample").PopulateLabels();
                newFormat.Format = newLayoutForm.FormatName;
                // Convert.ToInt16 throws if the entered size does not fit in a 16-bit integer.
                newFormat.PanelModel.Height = Convert.ToInt16(newLayoutForm.LayoutHeight);
                newFormat.PanelModel.Width = Convert.ToInt16(newLayoutForm.LayoutWidth);
                if (JsonHelper.WriteJsonFile(newFormat, Application.StartupPath + @"\Formats\" + newLayoutForm.FormatName + ".json"))
                {
                    _isNewLayout = true;
                    HasChanges = true;
                    FormatPack = newLayoutForm.FormatName;
                    SetBarcodeFormat();
                }
            }
        }

        /// <summary>
        /// Reloads FormatPack from its file, which discards all in-memory edits. This is the format
        /// last loaded or saved, not necessarily the user's default.
        /// </summary>
        private void revertButton_Click(object sender, EventArgs e)
        {
            if (HasChanges && MessageBox.Show("Changes were already made! Revert to original format?", "Confirm Box", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) == DialogResult.No)
                return;

            _revertFlag = true;
            HasChanges = false;
            saveButton.Enabled = false;
            SetBarcodeFormat();
        }

        private void saveButton_Click(object sender, EventArgs e)
        {
            if (!HasChanges)
                return;

            //validate layout
            if (_barcodeLayoutControl.panel.Controls.Count == 0)
            {
                MessageBox.Show("Barcode layout is blank!", "Invalid Layout", MessageBoxButtons.OK, MessageBoxIcon.Warning);
                return;
            }
            var newFormat = FormatPack;
            // The built-in names (compared in lower case) and non-default formats force Save As,
            // unless the layout was just created here. Cancelling the dialog aborts the save.
            var excludeFormats = new[] { "default30x20", "default30x25", "sample" };
            if (excludeFormats.Contains(newFormat.ToLower()) || (!_isNewLayout && UserSettings.Instance.Format != FormatPack))
            {
                var saveFormatForm = new SaveFormatForm { Text = @"Save As" };
                saveFormatForm.ShowDialog();
                if (!saveFormatForm.Save)
                    return;
                newFormat = saveFormatForm.FormatName;
            }

            // The models are scaled back to 1 so the file holds unzoomed values. If the write
            // fails, the form stays open with Scale already set to 1.
            _barcodeLabelVm.ScaleLabelModelListDown(BarcodeLabelVm.BarcodeFormatPack.BaseBarcodeLabelModelList);
            _barcodeLabelVm.BarcodeFormatPack.Scale = 1;
            _barcodeLabelVm.BarcodeFormatPack.Format = newFormat;
            if (JsonHelper.WriteJsonFile(BarcodeLabelVm.BarcodeFormatPack, Application.StartupPath + @"\Formats\" + newFormat + ".json"))
            {
                FormatPack = newFormat;
                // Saving over the default format always sets RestartFlag. Any other name sets it
                // only if the user agrees to make it the default.
                if (UserSettings.Instance.Format == FormatPack)
                    RestartFlag = true;
                else
                {
                    if (MessageBox.Show("Set new format as default?\nThis will require application to restart.", "Format Saved!", MessageBoxButtons.YesNo) == DialogResult.Yes)
                        RestartFlag = true;
                }
                // Cleared before Close so FormClosing does not ask to cancel changes.
                HasChanges = false;
                Close();
            }
        }
        #endregion

        private void selectedcontrol_OnMouseUp(object sender, MouseEventArgs e)
        {
            // Releasing the mouse ends the drag. The move or resize mode then follows the hover
            // state again.
            _isPressed = false;
        }

        private void selectedcontrol_OnMouseDown(object sender, MouseEventArgs e)
        {
            // Only the left button starts a drag. The press point is the baseline for the deltas
            // computed in MouseMove.
            if (e.Button == MouseButtons.Left)
            {
                _isPressed = true;
                _lastCursorPosition = new Point(e.X, e.Y);
            }
        }
        /// <summary>
        /// _mouseResize is set only while no button is down. The mode is therefore fixed by where
        /// the cursor was just before the press: within 4 px of an edge means resize, anywhere else
        /// means move.
        /// </summary>
        bool _isPressed, _mouseResize;

        /// <summary>
        /// Acts only on the selected control. When no button is pressed, it sets the cursor shape
        /// and the mode. During a drag, it moves or resizes the control and copies the new size
        /// into the model. Left and right edges take priority over top and bottom in corners.
        /// </summary>
        private void selectedcontrol_OnMouseMove(object sender, MouseEventArgs e)
        {
            if (_selectedControl == null)
                return;
            if (_selectedControl != (Control)sender)
                return;
            var mouseLeft = Math.Abs(e.X) <= 4; //Cover 4 px in width
            var mouseRight = Math.Abs(e.X - ((Control)sender).Width) <= 4;
            var mouseBottom = Math.Abs(e.Y - ((Control)sender).Height) <= 4;
            var mouseTop = Math.Abs(e.Y) <= 4;
            var height = ((Control)sender).Height;
            var width = ((Control)sender).Width;

            if (_isPressed)
            {
                // The new position is the current position plus the cursor delta since MouseDown.
                // _lastCursorPosition is set on press, and again as a right or bottom edge moves.
                int newLeft = ((Control)sender).Left + (e.X - _lastCursorPosition.X);
                int newTop = ((Control)sender).Top + (e.Y - _lastCursorPosition.Y);
                if (!_mouseResize)
                {
                    // Moves keep the 2 px right and bottom margin. Example: a 200 px wide panel
                    // with a 50 px control accepts newLeft up to 148.
                    var panelWidth = _barcodeLayoutControl.panel.Width - width - 2;
                    var panelHeight = _barcodeLayoutControl.panel.Height - height - 2;
                    if (newLeft > _barcodeLayoutControl.Left && newLeft <= panelWidth)
                        ((Control)sender).Left = newLeft;
                    if (newTop > _barcodeLayoutControl.Top && newTop <= panelHeight)
                        ((Control)sender).Top = newTop;
                }
                else
                {
                    if (mouseLeft)
                    {
                        if (newLeft < 2)//Cover 2 px on left
                            return;
                        // Dragging the left edge shrinks the width by the cursor delta and moves
                        // Left by the same amount. The cursor stays at the control's left edge, so
                        // the baseline is not reset.
                        width = width - (e.X - _lastCursorPosition.X);
                        ((Control)sender).Left = newLeft;
                    }
                    else if (mouseRight)
                    {
                        // The new width must fit between newLeft and the panel's right margin.
                        // Example: panel 200, Left 20, width 50, baseline X 48 and cursor X 58
                        // give a delta of 10, a limit of 168 and a new width of 60.
                        var panelWidth = _barcodeLayoutControl.panel.Width - newLeft - 2;
                        width = width + (e.X - _lastCursorPosition.X);
                        if (width > panelWidth)
                            return;
                        // The right edge follows the cursor, so the next move adds only its own step.
                        _lastCursorPosition.X = e.X;
                    }
                    else if (mouseTop)
                    {
                        if (newTop < 2) //Cover 2 px on top
                            return;
                        // Top-edge resize mirrors the left edge: the height shrinks as Top moves
                        // down by the same delta.
                        height = height - (e.Y - _lastCursorPosition.Y);
                        ((Control)sender).Top = ((Control)sender).Top + (e.Y - _lastCursorPosition.Y);
                    }
                    else if (mouseBottom)
                    {
                        // Bottom-edge resize mirrors the right edge: the height grows by the step
                        // and is capped by the panel's bottom margin, and the baseline Y follows
                        // the cursor.
                        var panelHeight = _barcodeLayoutControl.panel.Height - newTop - 2;
                        height = height + (e.Y - _lastCursorPosition.Y);
                        if (height > panelHeight)
                            return;
                        _lastCursorPosition.Y = e.Y;
                    }
                }
                ((Control)sender).Height = height;
                ((Control)sender).Width = width;
                // The model follows the control's size so the grid and the saved file match what
                // was drawn. Position changes made by dragging are not copied into the model here.
                _selectedLabel.Height = height;
                _selectedLabel.Width = width;
                propertyGridLabelEditor.Refresh();
                _selectedControl = (Control)sender;
                _barcodeLayoutControl.panel.Refresh();
                saveButton.Enabled = true;
                HasChanges = true;
            }
            else
            {
                // Within 4 px of the left or right edge the cursor shows a horizontal resize. Near
                // the top or bottom it shows a vertical resize. Anywhere else a press moves the
                // control.
                if (mouseLeft || mouseRight)
                {
                    ((Control)sender).Cursor = Cursors.SizeWE;
                    _mouseResize = true;
                }
                else if (mouseTop || mouseBottom)
                {
                    ((Control)sender).Cursor = Cursors.SizeNS;
                    _mouseResize = true;
                }
                else
                {
                    ((Control)sender).Cursor = Cursors.Arrow;
                    _mouseResize = false;
                }
            }
        }
    }
}
