/*
 * Edits an ObjectFilter through four rows, each with a caption, a two-character hex box and a
 * reset button, for the source and target NND and object values. Each box shows either a two-digit
 * hex byte or the placeholder "XX". Its TextChanged handler parses the text back into the filter,
 * setting the matching Enabled flag for a valid byte and clearing it otherwise. SetUI copies the
 * filter's values into the boxes and enables them, and ResetUI puts every box back to "XX" and
 * disables it. The reset buttons only rewrite "XX" and leave the filter update to the TextChanged
 * handlers.
 */
using System;
using System.Globalization;
using System.Drawing;
using System.Windows.Forms;
using SyraVik.Workshop.Filters;

namespace SyraVik.Workshop.Components.Filters{
  public class ObjectFilterSettings : FilterSettings{
    #region controls

    /// <summary>
    /// Read-only text boxes serve as row captions, the masked boxes hold the hex value, and the
    /// buttons clear it.
    /// </summary>
    private TextBox _sourceNndFilterLabelTextBox;
    private MaskedTextBox _sourceNndFilterMaskedTextBox;
    private Button _resetSourceNndFilterButton;

    private TextBox _sourceObjectFilterLabelTextBox;
    private MaskedTextBox _sourceObjectFilterMaskedTextBox;
    private Button _resetSourceObjectFilterButton;

    private TextBox _targetNndFilterLabelTextBox;
    private MaskedTextBox _targetNndFilterMaskedTextBox;
    private Button _resetTargetNndFilterButton;

    private TextBox _targetObjectFilterLabelTextBox;
    private MaskedTextBox _targetObjectFilterMaskedTextBox;
    private Button _resetTargetObjectFilterButton;

    #endregion

    /// <summary>
    /// InitializeComponent must run first because InitEvents subscribes to the controls it creates;
    /// in the other order the fields would still be null.
    /// </summary>
    public ObjectFilterSettings(){
      InitializeComponent();
      InitEvents();
    }

    /// <summary>
    /// Layout is suspended on both this control and the table, so the text and enabled changes
    /// below cause one layout pass at the end.
    /// </summary>
    protected override void ResetUI(){
      SuspendLayout();
      TableLayoutPanel.SuspendLayout();
      //
      base.ResetUI();
      //
      _sourceNndFilterMaskedTextBox.Text = "XX";
      _sourceObjectFilterMaskedTextBox.Text = "XX";

      _targetNndFilterMaskedTextBox.Text = "XX";
      _targetObjectFilterMaskedTextBox.Text = "XX";
      //
      _sourceNndFilterMaskedTextBox.Enabled = _resetSourceNndFilterButton.Enabled = false;
      _sourceObjectFilterMaskedTextBox.Enabled = _resetSourceObjectFilterButton.Enabled = false;

      _targetNndFilterMaskedTextBox.Enabled = _resetTargetNndFilterButton.Enabled = false;
      _targetObjectFilterMaskedTextBox.Enabled = _resetTargetObjectFilterButton.Enabled = false;
      //
      TableLayoutPanel.ResumeLayout(false);
      TableLayoutPanel.PerformLayout();
      ResumeLayout(false);
      PerformLayout();
    }

    /// <summary>
    /// A value whose Enabled flag is set is written as two uppercase hex digits, e.g. 10 becomes
    /// "0A" and 255 becomes "FF"; a disabled one is written as "XX". Setting Text fires the
    /// TextChanged handlers, which parse "0A" back to 10 and store the same value and flag again.
    /// The casts fail if filter is not an ObjectFilter.
    /// </summary>
    protected override void SetUI(){
      SuspendLayout();
      TableLayoutPanel.SuspendLayout();
      base.SetUI();
      //
      _sourceNndFilterMaskedTextBox.Text = ((ObjectFilter) filter).EnabledSourceNnd
        ? ((ObjectFilter) filter).SourceNnd.ToString("X2")
        : "XX";
      _sourceObjectFilterMaskedTextBox.Text = ((ObjectFilter) filter).EnabledSourceObject
        ? ((ObjectFilter) filter).SourceObject.ToString("X2")
        : "XX";

      _targetNndFilterMaskedTextBox.Text = ((ObjectFilter) filter).EnabledTargetNnd
        ? ((ObjectFilter) filter).TargetNnd.ToString("X2")
        : "XX";
      _targetObjectFilterMaskedTextBox.Text = ((ObjectFilter) filter).EnabledTargetObject
        ? ((ObjectFilter) filter).TargetObject.ToString("X2")
        : "XX";
      //
      _sourceNndFilterMaskedTextBox.Enabled = _resetSourceNndFilterButton.Enabled = true;
      _sourceObjectFilterMaskedTextBox.Enabled = _resetSourceObjectFilterButton.Enabled = true;

      _targetNndFilterMaskedTextBox.Enabled = _resetTargetNndFilterButton.Enabled = true;
      _targetObjectFilterMaskedTextBox.Enabled = _resetTargetObjectFilterButton.Enabled = true;
      //
      TableLayoutPanel.ResumeLayout(false);
      TableLayoutPanel.PerformLayout();
      ResumeLayout(false);
      PerformLayout();
    }

    #region events

    /// <summary>
    /// Each reset button and each masked box gets its own Click and TextChanged handler, while all
    /// four boxes share one KeyPress handler and one LostFocus handler.
    /// </summary>
    private void InitEvents(){
      _resetSourceNndFilterButton.Click += ResetSourceNndFilterButtonOnClick;
      _resetSourceObjectFilterButton.Click += ResetSourceObjectFilterButtonOnClick;

      _resetTargetNndFilterButton.Click += ResetTargetNndFilterButtonOnClick;
      _resetTargetObjectFilterButton.Click += ResetTargetObjectFilterButtonOnClick;

      _sourceNndFilterMaskedTextBox.KeyPress += MaskedTextBoxKeyPress;
      _sourceObjectFilterMaskedTextBox.KeyPress += MaskedTextBoxKeyPress;

      _targetNndFilterMaskedTextBox.KeyPress += MaskedTextBoxKeyPress;
      _targetObjectFilterMaskedTextBox.KeyPress += MaskedTextBoxKeyPress;

      _sourceNndFilterMaskedTextBox.LostFocus += MaskedTextBoxLostFocus;
      _sourceObjectFilterMaskedTextBox.LostFocus += MaskedTextBoxLostFocus;

      _targetNndFilterMaskedTextBox.LostFocus += MaskedTextBoxLostFocus;
      _targetObjectFilterMaskedTextBox.LostFocus += MaskedTextBoxLostFocus;

      _sourceNndFilterMaskedTextBox.TextChanged += SourceNndFilterMaskedTextBoxOnTextChanged;
      _sourceObjectFilterMaskedTextBox.TextChanged += SourceObjectFilterMaskedTextBoxOnTextChanged;

      _targetNndFilterMaskedTextBox.TextChanged += TargetNndFilterMaskedTextBoxOnTextChanged;
      _targetObjectFilterMaskedTextBox.TextChanged += TargetObjectFilterMaskedTextBoxOnTextChanged;
    }

    /// <summary>
    /// Only the text changes here; the TextChanged handler fired by this assignment clears the
    /// filter's flag.
    /// </summary>
    private void ResetSourceNndFilterButtonOnClick(object sender, EventArgs e){
      _sourceNndFilterMaskedTextBox.Text = "XX";
    }

    private void ResetSourceObjectFilterButtonOnClick(object sender, EventArgs e){
      _sourceObjectFilterMaskedTextBox.Text = "XX";
    }

    private void ResetTargetNndFilterButtonOnClick(object sender, EventArgs e){
      _targetNndFilterMaskedTextBox.Text = "XX";
    }

    private void ResetTargetObjectFilterButtonOnClick(object sender, EventArgs e){
      _targetObjectFilterMaskedTextBox.Text = "XX";
    }

    /// <summary>
    /// "XX" and an empty box disable the value. Otherwise each X is replaced with 0 before parsing
    /// as invariant-culture hex, so "X7" yields 7 and "3X" yields 0x30 = 48. Text that is still not
    /// hex, such as "G1", fails TryParse and also disables the value. On failure only the flag
    /// changes, and the previously stored byte stays in the filter.
    /// </summary>
    private void SourceNndFilterMaskedTextBoxOnTextChanged(object sender, EventArgs e){
      // With no filter attached, text changes, including the "XX" written by ResetUI, update
      // nothing.
      if(filter == null) return;
      byte sourceNnd;
      if(_sourceNndFilterMaskedTextBox.Text != "XX" && _sourceNndFilterMaskedTextBox.Text != "" &&
          byte.TryParse(_sourceNndFilterMaskedTextBox.Text.Replace('X', '0'), NumberStyles.HexNumber, CultureInfo.InvariantCulture, out sourceNnd)){
        ((ObjectFilter) filter).EnabledSourceNnd = true;
        ((ObjectFilter) filter).SourceNnd = sourceNnd;
      } else{
        ((ObjectFilter) filter).EnabledSourceNnd = false;
      }
    }

    /// <summary>
    /// Uses the same parsing as the source NND handler, applied to SourceObject and its flag.
    /// </summary>
    private void SourceObjectFilterMaskedTextBoxOnTextChanged(object sender, EventArgs e){
      if(filter == null) return;
      byte sourceObject;
      if(_sourceObjectFilterMaskedTextBox.Text != "XX" && _sourceObjectFilterMaskedTextBox.Text != "" &&
          byte.TryParse(_sourceObjectFilterMaskedTextBox.Text.Replace('X', '0'), NumberStyles.HexNumber, CultureInfo.InvariantCulture, out sourceObject)){
        ((ObjectFilter) filter).EnabledSourceObject = true;
        ((ObjectFilter) filter).SourceObject = sourceObject;
      } else{
        ((ObjectFilter) filter).EnabledSourceObject = false;
      }
    }

    /// <summary>
    /// Uses the same parsing as the source NND handler, applied to TargetNnd and its flag.
    /// </summary>
    private void TargetNndFilterMaskedTextBoxOnTextChanged(object sender, EventArgs e){
      if(filter == null) return;
      byte targetNnd;
      if(_targetNndFilterMaskedTextBox.Text != "XX" && _targetNndFilterMaskedTextBox.Text != "" &&
          byte.TryParse(_targetNndFilterMaskedTextBox.Text.Replace('X', '0'), NumberStyles.HexNumber, CultureInfo.InvariantCulture, out targetNnd)){
        ((ObjectFilter) filter).EnabledTargetNnd = true;
        ((ObjectFilter) filter).TargetNnd = targetNnd;
      } else{
        ((ObjectFilter) filter).EnabledTargetNnd = false;
      }
    }

    /// <summary>
    /// Uses the same parsing as the source NND handler, applied to TargetObject and its flag.
    /// </summary>
    private void TargetObjectFilterMaskedTextBoxOnTextChanged(object sender, EventArgs e){
      if(filter == null) return;
      byte targetObject;
      if(_targetObjectFilterMaskedTextBox.Text != "XX" && _targetObjectFilterMaskedTextBox.Text != "" &&
          byte.TryParse(_targetObjectFilterMaskedTextBox.Text.Replace('X', '0'), NumberStyles.HexNumber, CultureInfo.InvariantCulture, out targetObject)){
        ((ObjectFilter) filter).EnabledTargetObject = true;
        ((ObjectFilter) filter).TargetObject = targetObject;
      } else{
        ((ObjectFilter) filter).EnabledTargetObject = false;
      }
    }

    #endregion

    #region Initializing

    /// <summary>
    /// The table has four 21-pixel rows and four columns: the caption at 50%, a fixed 4-pixel gap,
    /// the value box at 50%, and a 21-pixel column for the 20x20 reset button. Each masked box uses
    /// the mask "&amp;&amp;" with AsciiOnly, giving two required ASCII character positions.
    /// Overwrite mode makes a typed character replace the one under the caret instead of shifting
    /// the other.
    /// </summary>
    private void InitializeComponent(){
      SuspendLayout();
      //
      // TableLayoutPanel
      //
      TableLayoutPanel = new TableLayoutPanelWithSeparator();
      //
      // SourceNndFilterLabelTextBox
      //
      _sourceNndFilterLabelTextBox = new TextBox();
      _sourceNndFilterLabelTextBox.BorderStyle = BorderStyle.FixedSingle;
      _sourceNndFilterLabelTextBox.Dock = DockStyle.Fill;
      _sourceNndFilterLabelTextBox.Margin = new Padding(0);
      _sourceNndFilterLabelTextBox.Name = "SourceNndFilterLabelTextBox";
      _sourceNndFilterLabelTextBox.ReadOnly = true;
      _sourceNndFilterLabelTextBox.Text = "Источник NND";
      //
      // SourceNndFilterMaskedTextBox
      //
      _sourceNndFilterMaskedTextBox = new MaskedTextBox();
      _sourceNndFilterMaskedTextBox.AllowPromptAsInput = true;
      _sourceNndFilterMaskedTextBox.AsciiOnly = true;
      _sourceNndFilterMaskedTextBox.BorderStyle = BorderStyle.FixedSingle;
      _sourceNndFilterMaskedTextBox.CutCopyMaskFormat = MaskFormat.ExcludePromptAndLiterals;
      _sourceNndFilterMaskedTextBox.Dock = DockStyle.Fill;
      _sourceNndFilterMaskedTextBox.InsertKeyMode = InsertKeyMode.Overwrite;
      _sourceNndFilterMaskedTextBox.Margin = new Padding(0);
      _sourceNndFilterMaskedTextBox.Mask = new string('&', 2);
      _sourceNndFilterMaskedTextBox.Name = "SourceNndFilterMaskedTextBox";
      _sourceNndFilterMaskedTextBox.TextAlign = HorizontalAlignment.Center;
      //
      // ResetSourceNndFilterButton
      //
      _resetSourceNndFilterButton = new Button();
      _resetSourceNndFilterButton.Margin = new Padding(0);
      _resetSourceNndFilterButton.Name = "ResetSourceNndFilterButton";
      _resetSourceNndFilterButton.Padding = new Padding(0);
      _resetSourceNndFilterButton.Size = new Size(20, 20);
      _resetSourceNndFilterButton.Text = "x";
      _resetSourceNndFilterButton.TextAlign = ContentAlignment.MiddleCenter;
      //
      // SourceObjectFilterLabelTextBox
      //
      _sourceObjectFilterLabelTextBox = new TextBox();
      _sourceObjectFilterLabelTextBox.BorderStyle = BorderStyle.FixedSingle;
      _sourceObjectFilterLabelTextBox.Dock = DockStyle.Fill;
      _sourceObjectFilterLabelTextBox.Margin = new Padding(0);
      _sourceObjectFilterLabelTextBox.Name = "SourceObjectFilterLabelTextBox";
      _sourceObjectFilterLabelTextBox.ReadOnly = true;
      _sourceObjectFilterLabelTextBox.Text = "Объект источник";
      //
      // SourceObjectFilterMaskedTextBox
      //
      _sourceObjectFilterMaskedTextBox = new MaskedTextBox();
      _sourceObjectFilterMaskedTextBox.AllowPromptAsInput = true;
      _sourceObjectFilterMaskedTextBox.AsciiOnly = true;
      _sourceObjectFilterMaskedTextBox.BorderStyle = BorderStyle.FixedSingle;
      _sourceObjectFilterMaskedTextBox.CutCopyMaskFormat = MaskFormat.ExcludePromptAndLiterals;
      _sourceObjectFilterMaskedTextBox.Dock = DockStyle.Fill;
      _sourceObjectFilterMaskedTextBox.InsertKeyMode = InsertKeyMode.Overwrite;
      _sourceObjectFilterMaskedTextBox.Margin = new Padding(0);
      _sourceObjectFilterMaskedTextBox.Mask = new string('&', 2);
      _sourceObjectFilterMaskedTextBox.Name = "SourceObjectFilterMaskedTextBox";
      _sourceObjectFilterMaskedTextBox.TextAlign = HorizontalAlignment.Center;
      //
      // ResetSourceObjectFilterButton
      //
      _resetSourceObjectFilterButton = new Button();
      _resetSourceObjectFilterButton.Margin = new Padding(0);
      _resetSourceObjectFilterButton.Name = "ResetSourceObjectFilterButton";
      _resetSourceObjectFilterButton.Padding = new Padding(0);
      _resetSourceObjectFilterButton.Size = new Size(20, 20);
      _resetSourceObjectFilterButton.Text = "x";
      _resetSourceObjectFilterButton.TextAlign = ContentAlignment.MiddleCenter;
      //
      // TargetNndFilterLabelTextBox
      //
      _targetNndFilterLabelTextBox = new TextBox();
      _targetNndFilterLabelTextBox.BorderStyle = BorderStyle.FixedSingle;
      _targetNndFilterLabelTextBox.Dock = DockStyle.Fill;
      _targetNndFilterLabelTextBox.Margin = new Padding(0);
      _targetNndFilterLabelTextBox.Name = "TargetNndFilterLabelTextBox";
      _targetNndFilterLabelTextBox.ReadOnly = true;
      _targetNndFilterLabelTextBox.Text = "Целевой NND";
      //
      // TargetNndFilterMaskedTextBox
      //
      _targetNndFilterMaskedTextBox = new MaskedTextBox();
      _targetNndFilterMaskedTextBox.AllowPromptAsInput = true;
      _targetNndFilterMaskedTextBox.AsciiOnly = true;
      _targetNndFilterMaskedTextBox.BorderStyle = BorderStyle.FixedSingle;
      _targetNndFilterMaskedTextBox.CutCopyMaskFormat = MaskFormat.ExcludePromptAndLiterals;
      _targetNndFilterMaskedTextBox.Dock = DockStyle.Fill;
      _targetNndFilterMaskedTextBox.InsertKeyMode = InsertKeyMode.Overwrite;
      _targetNndFilterMaskedTextBox.Margin = new Padding(0);
      _targetNndFilterMaskedTextBox.Mask = new string('&', 2);
      _targetNndFilterMaskedTextBox.Name = "TargetNndFilterMaskedTextBox";
      _targetNndFilterMaskedTextBox.TextAlign = HorizontalAlignment.Center;
      //
      // ResetTargetNndFilterButton
      //
      _resetTargetNndFilterButton = new Button();
      _resetTargetNndFilterButton.Margin = new Padding(0);
      _resetTargetNndFilterButton.Name = "ResetTargetNndFilterButton";
      _resetTargetNndFilterButton.Padding = new Padding(0);
      _resetTargetNndFilterButton.Size = new Size(20, 20);
      _resetTargetNndFilterButton.Text = "x";
      _resetTargetNndFilterButton.TextAlign = ContentAlignment.MiddleCenter;
      //
      // TargetObjectFilterLabelTextBox
      //
      _targetObjectFilterLabelTextBox = new TextBox();
      _targetObjectFilterLabelTextBox.BorderStyle = BorderStyle.FixedSingle;
      _targetObjectFilterLabelTextBox.Dock = DockStyle.Fill;
      _targetObjectFilterLabelTextBox.Margin = new Padding(0);
      _targetObjectFilterLabelTextBox.Name = "TargetObjectFilterLabelTextBox";
      _targetObjectFilterLabelTextBox.ReadOnly = true;
      _targetObjectFilterLabelTextBox.Text = "Целевой объект";
      //
      // TargetObjectFilterMaskedTextBox
      //
      _targetObjectFilterMaskedTextBox = new MaskedTextBox();
      _targetObjectFilterMaskedTextBox.AllowPromptAsInput = true;
      _targetObjectFilterMaskedTextBox.AsciiOnly = true;
      _targetObjectFilterMaskedTextBox.BorderStyle = BorderStyle.FixedSingle;
      _targetObjectFilterMaskedTextBox.CutCopyMaskFormat = MaskFormat.ExcludePromptAndLiterals;
      _targetObjectFilterMaskedTextBox.Dock = DockStyle.Fill;
      _targetObjectFilterMaskedTextBox.InsertKeyMode = InsertKeyMode.Overwrite;
      _targetObjectFilterMaskedTextBox.Margin = new Padding(0);
      _targetObjectFilterMaskedTextBox.Mask = new string('&', 2);
      _targetObjectFilterMaskedTextBox.Name = "TargetObjectFilterMaskedTextBox";
      _targetObjectFilterMaskedTextBox.TextAlign = HorizontalAlignment.Center;
      //
      // ResetTargetObjectFilterButton
      //
      _resetTargetObjectFilterButton = new Button();
      _resetTargetObjectFilterButton.Margin = new Padding(0);
      _resetTargetObjectFilterButton.Name = "ResetTargetObjectFilterButton";
      _resetTargetObjectFilterButton.Padding = new Padding(0);
      _resetTargetObjectFilterButton.Size = new Size(20, 20);
      _resetTargetObjectFilterButton.Text = "x";
      _resetTargetObjectFilterButton.TextAlign = ContentAlignment.MiddleCenter;
      //
      // TableLayoutPanel
      //
      TableLayoutPanel.Anchor = AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right;
      TableLayoutPanel.ColumnCount = 4;
      TableLayoutPanel.ColumnStyles.Add(new ColumnStyle(SizeType.Percent, 50F));
      TableLayoutPanel.ColumnStyles.Add(new ColumnStyle(SizeType.Absolute, 4F));
      TableLayoutPanel.ColumnStyles.Add(new ColumnStyle(SizeType.Percent, 50F));
      TableLayoutPanel.ColumnStyles.Add(new ColumnStyle(SizeType.Absolute, 21F));
      TableLayoutPanel.FirstColumnMinWidth = 10F;
      TableLayoutPanel.SecondColumnMinWidth = 10F;
      TableLayoutPanel.Margin = new Padding(0);
      TableLayoutPanel.MinimumSize = new Size(50, 25);
      TableLayoutPanel.RowCount = 4;
      TableLayoutPanel.RowStyles.Add(new RowStyle(SizeType.Absolute, 21F));
      TableLayoutPanel.RowStyles.Add(new RowStyle(SizeType.Absolute, 21F));
      TableLayoutPanel.RowStyles.Add(new RowStyle(SizeType.Absolute, 21F));
      TableLayoutPanel.RowStyles.Add(new RowStyle(SizeType.Absolute, 21F));
      TableLayoutPanel.SetSeparator(1);
      TableLayoutPanel.SuspendLayout();

      TableLayoutPanel.Controls.Add(_sourceNndFilterLabelTextBox, 0, 0);
      TableLayoutPanel.Controls.Add(_sourceNndFilterMaskedTextBox, 2, 0);
      TableLayoutPanel.Controls.Add(_resetSourceNndFilterButton, 3, 0);

      TableLayoutPanel.Controls.Add(_sourceObjectFilterLabelTextBox, 0, 1);
      TableLayoutPanel.Controls.Add(_sourceObjectFilterMaskedTextBox, 2, 1);
      TableLayoutPanel.Controls.Add(_resetSourceObjectFilterButton, 3, 1);

      TableLayoutPanel.Controls.Add(_targetNndFilterLabelTextBox, 0, 2);
      TableLayoutPanel.Controls.Add(_targetNndFilterMaskedTextBox, 2, 2);
      TableLayoutPanel.Controls.Add(_resetTargetNndFilterButton, 3, 2);

      TableLayoutPanel.Controls.Add(_targetObjectFilterLabelTextBox, 0, 3);
      TableLayoutPanel.Controls.Add(_targetObjectFilterMaskedTextBox, 2, 3);
      TableLayoutPanel.Controls.Add(_resetTargetObjectFilterButton, 3, 3);
      TableLayoutPanel.Size = new Size(200, 100);
      //
      // ObjectFilterSettings
      //
      AutoSize = true;
      AutoSizeMode = AutoSizeMode.GrowAndShrink;
      Controls.Add(TableLayoutPanel);
      DoubleBuffered = true;
      Name = "ObjectFilterSettings";

      TableLayoutPanel.ResumeLayout(false);
      TableLayoutPanel.PerformLayout();
      ResumeLayout(false);
      PerformLayout();
    }

    #endregion
  }
}
