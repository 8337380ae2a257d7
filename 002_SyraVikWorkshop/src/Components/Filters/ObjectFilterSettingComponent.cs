/*
 * Builds and drives a settings panel that edits four byte-valued fields of an ObjectFilter, each
 * through a two-character hex entry with its own reset button. InitUI creates a collapsible
 * expander holding a four-row grid of read-only captions, entry boxes and reset buttons.
 * InitEvents then wires resize, click, key, focus and text-change handlers to those controls, so
 * it needs InitUI to have run first. SetUI copies the attached filter into the entries and enables
 * them, while ResetUI sets every entry to "XX" and disables it. Each entry's TextChanged handler
 * writes back to the filter, so text changes made by SetUI, ResetUI and the reset buttons also
 * reach the filter whenever one is attached.
 */
namespace SyraVik.Workshop.Components.Filters
{
  #region Usings

  using System;
  using System.Globalization;
  using System.Windows.Forms;
  using SyraVik.Workshop.Filters;

  #endregion

  /// <summary>
  /// SetUI and the TextChanged handlers cast Filter straight to ObjectFilter, so any other filter
  /// type attached here throws InvalidCastException.
  /// </summary>
  public class ObjectFilterSettingComponent : FilterSettingBaseComponent
  {
    #region Fields

    /// <summary>
    /// The expander is the one control this class adds to the base component's grid; the table and
    /// everything in it live inside the expander's Content.
    /// </summary>
    private Expander               _objectExpander;
    private TableLayoutPanelWithSeparator _tableLayoutPanel;
    /// <summary>
    /// Fills the 4-pixel column between captions and entries across all four rows and shows a
    /// horizontal-resize cursor.
    /// </summary>
    private Panel          _separatorPanel;

    /// <summary>
    /// Each of the four rows repeats this trio: a read-only TextBox used as a caption, a
    /// two-character masked entry, and a reset button that puts the entry back to "XX".
    /// </summary>
    private TextBox        _sourceNndFilterLabelTextBox;
    private MaskedTextBox  _sourceNndFilterMaskedTextBox;
    private Button         _resetSourceNndFilterButton;

    private TextBox        _sourceObjectFilterLabelTextBox;
    private MaskedTextBox  _sourceObjectFilterMaskedTextBox;
    private Button         _resetSourceObjectFilterButton;

    private TextBox        _targetNndFilterLabelTextBox;
    private MaskedTextBox  _targetNndFilterMaskedTextBox;
    private Button         _resetTargetNndFilterButton;
    
    private TextBox        _targetObjectFilterLabelTextBox;
    private MaskedTextBox  _targetObjectFilterMaskedTextBox;
    private Button         _resetTargetObjectFilterButton;

    #endregion

    #region Protected  MEthods

    /// <summary>
    /// Layout is suspended on the component, the expander and the table while children are added.
    /// ResumeLayout(false) followed by PerformLayout at the end then runs one layout pass over the
    /// finished tree instead of one per added control.
    /// </summary>
    protected override void InitUI()
    {
      base.InitUI();

      SuspendLayout();

      _objectExpander = new Expander { Dock = DockStyle.Fill, Header = "Настройка объектного фильтра" };

      _separatorPanel = new Panel { Dock = DockStyle.Fill, Cursor = Cursors.SizeWE, Margin = new Padding(1, 0, 1, 0) };

      // Caption and entry columns share the width left after the fixed 4-pixel separator and
      // 21-pixel button columns, which fit the 20x20 reset buttons. Example: a table 282 wide
      // leaves 282 - 25 = 257, about 128 for each percent column. The four rows are fixed at 21
      // pixels each.
      _tableLayoutPanel = new TableLayoutPanelWithSeparator
      {
        Anchor         = AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right,
        AutoSize       = true,
        AutoSizeMode   = AutoSizeMode.GrowAndShrink,
        ColumnCount    = 4,
        ColumnStyles   = 
        {
          new ColumnStyle(SizeType.Percent, 50f),
          new ColumnStyle(SizeType.Absolute,  4f),
          new ColumnStyle(SizeType.Percent, 50f),
          new ColumnStyle(SizeType.Absolute, 21f),
        },
        FirstColumnMinWidth  = 10f,
        RowCount       = 4,
        RowStyles            =
        {
          new RowStyle(SizeType.Absolute, 21f),
          new RowStyle(SizeType.Absolute, 21f),
          new RowStyle(SizeType.Absolute, 21f),
          new RowStyle(SizeType.Absolute, 21f),
        },
        SecondColumnMinWidth = 10f
      };

      _sourceNndFilterLabelTextBox = new TextBox
      {
        Dock     = DockStyle.Fill,
        Name     = "SourceNndFilterLabelTextBox",
        Margin   = new Padding(0),
        Padding  = new Padding(0),
        ReadOnly = true,
        Text     = "Источник NND"
      };

      // The mask is two required character positions, the same as the literal "&&" on the target
      // NND entry, and matches the two-character text "XX" that means the field is off.
      _sourceNndFilterMaskedTextBox = new MaskedTextBox
      {
        AllowPromptAsInput     = true,
        AsciiOnly              = true,
        CutCopyMaskFormat      = MaskFormat.ExcludePromptAndLiterals,
        Dock                   = DockStyle.Fill,
        InsertKeyMode          = InsertKeyMode.Overwrite,
        Name                   = "SourceNndFilterMaskedTextBox",
        Margin                 = new Padding(0),
        Mask                   = new string('&', 2),
        Padding                = new Padding(0),
        TextAlign              = HorizontalAlignment.Center
      };

      _resetSourceNndFilterButton = new Button
      {
        Margin    = new Padding(0),
        Size      = new System.Drawing.Size(20, 20),
        Padding   = new Padding(0),
        Text      = "x",
        TextAlign = System.Drawing.ContentAlignment.MiddleCenter
      };


      _sourceObjectFilterLabelTextBox = new TextBox
      {
        Dock     = DockStyle.Fill,
        Name     = "SourceObjectFilterLabelTextBox",
        Margin   = new Padding(0),
        Padding  = new Padding(0),
        ReadOnly = true,
        Text     = "Источник объекта"
      };

      _sourceObjectFilterMaskedTextBox = new MaskedTextBox
      {
        AllowPromptAsInput = true,
        AsciiOnly          = true,
        CutCopyMaskFormat  = MaskFormat.ExcludePromptAndLiterals,
        Dock               = DockStyle.Fill,
        InsertKeyMode      = InsertKeyMode.Overwrite,
        Name               = "SourceObjectFilterMaskedTextBox",
        Margin             = new Padding(0),
        Mask               = new string('&', 2),
        Padding            = new Padding(0),
        TextAlign          = HorizontalAlignment.Center
      };

      _resetSourceObjectFilterButton = new Button
      {
        Margin    = new Padding(0),
        Size      = new System.Drawing.Size(20, 20),
        Padding   = new Padding(0),
        Text      = "x",
        TextAlign = System.Drawing.ContentAlignment.MiddleCenter
      };

      _targetNndFilterLabelTextBox = new TextBox
      {
        Dock     = DockStyle.Fill,
        Name     = "TargetNndFilterLabelTextBox",
        Margin   = new Padding(0),
        Padding  = new Padding(0),
        ReadOnly = true,
        Text     = "Цель NND"
      };

      _targetNndFilterMaskedTextBox = new MaskedTextBox
      {
        AllowPromptAsInput = true,
        AsciiOnly          = true,
        CutCopyMaskFormat  = MaskFormat.ExcludePromptAndLiterals,
        Dock               = DockStyle.Fill,
        InsertKeyMode      = InsertKeyMode.Overwrite,
        Name               = "TargetNndFilterMaskedTextBox",
        Margin             = new Padding(0),
        Mask               = "&&",
        Padding            = new Padding(0),
        TextAlign          = HorizontalAlignment.Center
      };

      _resetTargetNndFilterButton = new Button
      {
        Margin    = new Padding(0),
        Size      = new System.Drawing.Size(20, 20),
        Padding   = new Padding(0),
        Text      = "x",
        TextAlign = System.Drawing.ContentAlignment.MiddleCenter
      };

      _targetObjectFilterLabelTextBox = new TextBox
      {
        Dock     = DockStyle.Fill,
        Name     = "TargetObjectFilterLabelTextBox",
        Margin   = new Padding(0),
        Padding  = new Padding(0),
        ReadOnly = true,
        Text     = "Цель объект"
      };

      _targetObjectFilterMaskedTextBox = new MaskedTextBox
      {
        AllowPromptAsInput = true,
        AsciiOnly          = true,
        CutCopyMaskFormat  = MaskFormat.ExcludePromptAndLiterals,
        Dock               = DockStyle.Fill,
        InsertKeyMode      = InsertKeyMode.Overwrite,
        Name               = "TargetObjectFilterMaskedTextBox",
        Margin             = new Padding(0),
        Mask               = new string('&', 2),
        Padding            = new Padding(0),
        TextAlign          = HorizontalAlignment.Center
      };

      _resetTargetObjectFilterButton = new Button
      {
        Margin    = new Padding(0),
        Size      = new System.Drawing.Size(20, 20),
        Padding   = new Padding(0),
        Text      = "x",
        TextAlign = System.Drawing.ContentAlignment.MiddleCenter
      };

      // The table's layout stays suspended until every cell is filled, so it is not laid out again
      // after each Add.
      _tableLayoutPanel.SuspendLayout();
      // Column 1, row 0; SetRowSpan below stretches it over all four rows, so it forms one
      // vertical strip between captions and entries.
      _tableLayoutPanel.Controls.Add(_separatorPanel,                  1, 0);

      // Rows run source NND, source object, target NND, target object. Captions sit in column 0,
      // entries in column 2 and reset buttons in column 3.
      _tableLayoutPanel.Controls.Add(_sourceNndFilterLabelTextBox,     0, 0);
      _tableLayoutPanel.Controls.Add(_sourceObjectFilterLabelTextBox,  0, 1);
      _tableLayoutPanel.Controls.Add(_targetNndFilterLabelTextBox,     0, 2);
      _tableLayoutPanel.Controls.Add(_targetObjectFilterLabelTextBox,  0, 3);

      _tableLayoutPanel.Controls.Add(_sourceNndFilterMaskedTextBox,    2, 0);
      _tableLayoutPanel.Controls.Add(_resetSourceNndFilterButton,      3, 0);
      
      _tableLayoutPanel.Controls.Add(_sourceObjectFilterMaskedTextBox, 2, 1);
      _tableLayoutPanel.Controls.Add(_resetSourceObjectFilterButton,   3, 1);
      
      _tableLayoutPanel.Controls.Add(_targetNndFilterMaskedTextBox,    2, 2);
      _tableLayoutPanel.Controls.Add(_resetTargetNndFilterButton,      3, 2);
      
      _tableLayoutPanel.Controls.Add(_targetObjectFilterMaskedTextBox, 2, 3);
      _tableLayoutPanel.Controls.Add(_resetTargetObjectFilterButton,   3, 3);

      _tableLayoutPanel.SetRowSpan(_separatorPanel, 4);

      _objectExpander.SuspendLayout();
      // The table goes into the expander's Content panel, not the expander itself, so collapsing
      // the expander hides the whole grid.
      _objectExpander.Content.Controls.Add(_tableLayoutPanel);

      // Uses the base component's grid overload: column 0, row 1.
      Controls.Add(_objectExpander, 0, 1);

      // Inner containers resume first, then the component, so each outer pass sees children that
      // are already laid out.
      _tableLayoutPanel.ResumeLayout(false);
      _tableLayoutPanel.PerformLayout();
      _objectExpander.ResumeLayout(false);
      _objectExpander.PerformLayout();
      ResumeLayout(false);
      PerformLayout();
    }

    /// <summary>
    /// Every handler subscribed here dereferences a field created in InitUI, so calling this before
    /// InitUI throws NullReferenceException. Reset buttons and TextChanged handlers are one per
    /// row; KeyPress and LostFocus use a single shared handler each across all four entries.
    /// </summary>
    protected override void InitEvents()
    {
      base.InitEvents();

      _objectExpander.Resize                                 += ObjectExpanderOnResize;

      _resetSourceNndFilterButton.Click                      += ResetSourceNndFilterButtonOnClick;
      _resetSourceObjectFilterButton.Click                   += ResetSourceObjectFilterButtonOnClick;
      _resetTargetNndFilterButton.Click                      += ResetTargetNndFilterButtonOnClick;
      _resetTargetObjectFilterButton.Click                   += ResetTargetObjectFilterButtonOnClick;
      
      _sourceNndFilterMaskedTextBox.KeyPress                 += MaskedTextBoxKeyPress;
      _sourceObjectFilterMaskedTextBox.KeyPress              += MaskedTextBoxKeyPress;
      _targetNndFilterMaskedTextBox.KeyPress                 += MaskedTextBoxKeyPress;
      _targetObjectFilterMaskedTextBox.KeyPress              += MaskedTextBoxKeyPress;

      _sourceNndFilterMaskedTextBox.LostFocus                += MaskedTextBoxLostFocus;
      _sourceObjectFilterMaskedTextBox.LostFocus             += MaskedTextBoxLostFocus;
      _targetNndFilterMaskedTextBox.LostFocus                += MaskedTextBoxLostFocus;
      _targetObjectFilterMaskedTextBox.LostFocus             += MaskedTextBoxLostFocus;

      _sourceNndFilterMaskedTextBox.TextChanged              += SourceNndFilterMaskedTextBoxOnTextChanged;
      _sourceObjectFilterMaskedTextBox.TextChanged           += SourceObjectFilterMaskedTextBoxOnTextChanged;
      _targetNndFilterMaskedTextBox.TextChanged              += TargetNndFilterMaskedTextBoxOnTextChanged;
      _targetObjectFilterMaskedTextBox.TextChanged           += TargetObjectFilterMaskedTextBoxOnTextChanged;

    }

    /// <summary>
    /// If a filter is still attached when this runs, each Text assignment that changes the text
    /// raises TextChanged, and that handler clears the matching Enabled flag on the filter. With
    /// Filter null, only the boxes change.
    /// </summary>
    protected override void ResetUI()
    {
      base.ResetUI();

      SuspendLayout();
      _objectExpander.SuspendLayout();
      _tableLayoutPanel.SuspendLayout();


      _sourceNndFilterMaskedTextBox.Text                     = "XX";
      _sourceObjectFilterMaskedTextBox.Text                  = "XX";
      _targetNndFilterMaskedTextBox.Text                     = "XX";
      _targetObjectFilterMaskedTextBox.Text                  = "XX";

      // Each chained assignment disables an entry and its reset button together; rows stay inert
      // until SetUI enables them again.
      _sourceNndFilterMaskedTextBox.Enabled = _resetSourceNndFilterButton.Enabled                 = false;
      _sourceObjectFilterMaskedTextBox.Enabled = _resetSourceObjectFilterButton.Enabled           = false;
      _targetNndFilterMaskedTextBox.Enabled = _resetTargetNndFilterButton.Enabled                 = false;
      _targetObjectFilterMaskedTextBox.Enabled = _resetTargetObjectFilterButton.Enabled         = false;

      _tableLayoutPanel.ResumeLayout();
      _objectExpander.ResumeLayout();
      ResumeLayout();
    }

    /// <summary>
    /// Requires Filter to be a non-null ObjectFilter: each line casts it and reads a property, so a
    /// null Filter throws NullReferenceException here.
    /// </summary>
    protected override void SetUI()
    {
      base.SetUI();

      SuspendLayout();
      _objectExpander.SuspendLayout();
      _tableLayoutPanel.SuspendLayout();

      // Enabled fields are shown as two uppercase hex digits, for example 10 gives "0A" and 255
      // gives "FF"; disabled fields show "XX". TextChanged parses this text back, so the round
      // trip leaves the filter as it was: "0A" sets 10 with the flag on, and "XX" keeps the flag
      // off.
      _sourceNndFilterMaskedTextBox.Text                     = ((ObjectFilter)Filter).EnabledSourceNnd ? ((ObjectFilter)Filter).SourceNnd.ToString("X2") : "XX";
      _sourceObjectFilterMaskedTextBox.Text                  = ((ObjectFilter)Filter).EnabledSourceObject ? ((ObjectFilter)Filter).SourceObject.ToString("X2") : "XX";
      _targetNndFilterMaskedTextBox.Text                     = ((ObjectFilter)Filter).EnabledTargetNnd ? ((ObjectFilter)Filter).TargetNnd.ToString("X2") : "XX";
      _targetObjectFilterMaskedTextBox.Text = ((ObjectFilter)Filter).EnabledTargetObject ? ((ObjectFilter)Filter).TargetObject.ToString("X2") : "XX";

      // Entries become editable only after their text holds the filter's values.
      _sourceNndFilterMaskedTextBox.Enabled = _resetSourceNndFilterButton.Enabled                 = true;
      _sourceObjectFilterMaskedTextBox.Enabled = _resetSourceObjectFilterButton.Enabled           = true;
      _targetNndFilterMaskedTextBox.Enabled = _resetTargetNndFilterButton.Enabled                 = true;
      _targetObjectFilterMaskedTextBox.Enabled = _resetTargetObjectFilterButton.Enabled         = true;

      _tableLayoutPanel.ResumeLayout();
      _objectExpander.ResumeLayout();
      ResumeLayout();
    }

    #endregion

    #region Events handling

    /// <summary>
    /// AutoSize is turned off so the explicit Width is not overridden by auto-sizing, then turned
    /// back on so the height keeps following the rows. Example: a Content area 300 wide gives a
    /// table 282 wide.
    /// </summary>
    private void ObjectExpanderOnResize(object sender, EventArgs e)
    {
      _tableLayoutPanel.AutoSize = false;
      _tableLayoutPanel.Width    = _objectExpander.Content.Width - 18;
      _tableLayoutPanel.AutoSize = true;
    }

    /// <summary>
    /// The button only sets the text; the TextChanged handler then turns SourceNnd off on an
    /// attached filter. The same pattern holds for the other three reset handlers.
    /// </summary>
    private void ResetSourceNndFilterButtonOnClick(object sender, EventArgs e)
    {
      _sourceNndFilterMaskedTextBox.Text = "XX";
    }

    /// <summary>
    /// Setting "XX" turns SourceObject off on an attached filter through its TextChanged handler.
    /// </summary>
    private void ResetSourceObjectFilterButtonOnClick(object sender, EventArgs e)
    {
      _sourceObjectFilterMaskedTextBox.Text = "XX";
    }

    /// <summary>
    /// Setting "XX" turns TargetNnd off on an attached filter through its TextChanged handler.
    /// </summary>
    private void ResetTargetNndFilterButtonOnClick(object sender, EventArgs e)
    {
      _targetNndFilterMaskedTextBox.Text = "XX";
    }
    
    /// <summary>
    /// Setting "XX" turns TargetObject off on an attached filter through its TextChanged handler.
    /// </summary>
    private void ResetTargetObjectFilterButtonOnClick(object sender, EventArgs e)
    {
      _targetObjectFilterMaskedTextBox.Text = "XX";
    }


    /// <summary>
    /// Keeps the SourceNnd filter in step with its entry. Without a filter attached, edits only
    /// change the text. "XX", the empty string and non-hex text turn the field off; any other
    /// text turns it on and is parsed as hex.
    /// </summary>
    private void SourceNndFilterMaskedTextBoxOnTextChanged(object sender, EventArgs e)
    {
      // This guard makes text changes during InitUI, or during ResetUI with no filter, touch only
      // the box.
      if (Filter == null) return;

      byte sourceNnd;
      // Example: "A5" parses to 165 and turns the field on. "X5" is not "XX", so each uppercase X
      // becomes 0: "05" gives 5, and a half-filled entry counts as a value. "G1" fails TryParse
      // and turns the field off.
      if (_sourceNndFilterMaskedTextBox.Text != "XX" && _sourceNndFilterMaskedTextBox.Text != "" &&
          byte.TryParse(_sourceNndFilterMaskedTextBox.Text.Replace('X', '0'), NumberStyles.HexNumber, CultureInfo.InvariantCulture, out sourceNnd))
      {
        ((ObjectFilter)Filter).EnabledSourceNnd = true;
        ((ObjectFilter)Filter).SourceNnd = sourceNnd;
      }
      else
        ((ObjectFilter)Filter).EnabledSourceNnd = false;

    }
    
    /// <summary>
    /// Applies the same rules as the SourceNnd handler to SourceObject. Example: "7F" sets
    /// SourceObject to 127 and turns it on, while "XX" only clears EnabledSourceObject and leaves
    /// the stored byte as it was.
    /// </summary>
    private void SourceObjectFilterMaskedTextBoxOnTextChanged(object sender, EventArgs e)
    {
      if (Filter == null) return;

      byte sourceObject;
      if (_sourceObjectFilterMaskedTextBox.Text != "XX" && _sourceObjectFilterMaskedTextBox.Text != "" &&
          byte.TryParse(_sourceObjectFilterMaskedTextBox.Text.Replace('X', '0'), NumberStyles.HexNumber, CultureInfo.InvariantCulture, out sourceObject))
      {
        ((ObjectFilter)Filter).EnabledSourceObject = true;
        ((ObjectFilter)Filter).SourceObject = sourceObject;
      }
      else
        ((ObjectFilter)Filter).EnabledSourceObject = false;

    }
    
    /// <summary>
    /// Applies the same rules to TargetNnd. Example: "1X" becomes "10", which sets TargetNnd to 16
    /// and turns it on.
    /// </summary>
    private void TargetNndFilterMaskedTextBoxOnTextChanged(object sender, EventArgs e)
    {
      if (Filter == null) return;

      byte targetNnd;
      if (_targetNndFilterMaskedTextBox.Text != "XX" && _targetNndFilterMaskedTextBox.Text != "" &&
          byte.TryParse(_targetNndFilterMaskedTextBox.Text.Replace('X', '0'), NumberStyles.HexNumber, CultureInfo.InvariantCulture, out targetNnd))
      {
        ((ObjectFilter)Filter).EnabledTargetNnd = true;
        ((ObjectFilter)Filter).TargetNnd = targetNnd;
      }
      else
        ((ObjectFilter)Filter).EnabledTargetNnd = false;
    }
    
    /// <summary>
    /// Applies the same rules to TargetObject. Example: an empty text turns the field off without
    /// parsing, while "FF" sets 255 and turns it on.
    /// </summary>
    private void TargetObjectFilterMaskedTextBoxOnTextChanged(object sender, EventArgs e)
    {
      if (Filter == null) return;

      byte targetObject;
      if (_targetObjectFilterMaskedTextBox.Text != "XX" && _targetObjectFilterMaskedTextBox.Text != "" &&
          byte.TryParse(_targetObjectFilterMaskedTextBox.Text.Replace('X', '0'), NumberStyles.HexNumber, CultureInfo.InvariantCulture, out targetObject))
      {
        ((ObjectFilter)Filter).EnabledTargetObject = true;
        ((ObjectFilter)Filter).TargetObject = targetObject;
      }
      else
        ((ObjectFilter)Filter).EnabledTargetObject = false;
    }
    #endregion
  }
}
