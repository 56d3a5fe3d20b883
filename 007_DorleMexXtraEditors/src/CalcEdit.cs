/*
 * Provides a drop-down editor whose popup is a calculator and whose value is kept as a decimal.
 * Each time the popup opens or closes through SwitchPopupActivityCore, the user's text edit style
 * is saved and replaced with DisableTextEditor while the popup is visible. When the popup closes,
 * that style is restored, and inline editing resumes only if the style is Standard. Typed text is
 * checked in EditorValueChanging against Properties.Precision and against a static
 * DecimalConverter. The shown text is the raw value while the popup is open or the Standard editor
 * has focus, and the formatted display text otherwise.
 */
using System;
using System.Windows.Forms;
using System.ComponentModel;
using System.Drawing.Design;
using DorleMex.Utils;
using DorleMex.XtraEditors.Controls;
using DorleMex.XtraEditors.Persistent;
using DorleMex.XtraEditors.ViewInfo;
namespace DorleMex.XtraEditors {
    /// <summary>
    /// Represents calculator in-place editor that takes data input from a drop down list
    /// representing a calculator control when editing.
    /// </summary>
    [ToolboxItem(true)]
    public class CalcEdit : PopupBase {
        /// <summary>
        /// Initializes a new instance of the <see cref="T:CalcEdit"></see> class with default settings.
        /// </summary>
        public CalcEdit() : this(null) {
        }
        /// <summary>
        /// Casting -1 marks the style as not yet captured. The first popup switch fills it from
        /// Properties.TextEditStyle, and PropertiesChanged refreshes it whenever TextEditStyle
        /// changes directly.
        /// </summary>
        TextEditStyles editStyle = (TextEditStyles)(-1);
        public CalcEdit(PersistentCalcEdit p) : base(p) {
        }
        protected override bool SwitchPopupActivityCore(bool mode) {
            bool res = base.SwitchPopupActivityCore(mode);
            // The style is captured before looking at the result, so the marker is replaced even
            // when the base call refused to open.
            if(editStyle == (TextEditStyles)(-1)) editStyle = Properties.TextEditStyle;
            if(res) {
                // The style is re-read just before it is overwritten, so closing can put back
                // whatever was configured at the moment of opening.
                editStyle = Properties.TextEditStyle;
                Properties.SetEditStyle(TextEditStyles.DisableTextEditor);
                DeActivateEdit();
            } else {
                Properties.SetEditStyle(editStyle);
                // Only the Standard style reactivates inline editing after close; other styles
                // leave the editor inactive.
                if(editStyle == TextEditStyles.Standard)
                    ActivateEdit();
            }
            return res;
        }
        #region EditValue
        /// <summary>
        /// Gets or sets the value assigned to an editor.
        /// </summary>
        [Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), DefaultValue(0.0)]
        public override object EditValueCore { 
            get {return base.EditValueCore; } 
            set {
                // Null becomes 0. Any value whose string form the converter rejects also becomes 0
                // in the catch, so the base always receives a decimal. For example, "abc" stores
                // 0m and "12.5" stores 12.5m under a culture whose decimal separator is a dot.
                if (value == null) value = (decimal)0;
                try {
                    decimal val = (decimal)DConverter.ConvertFromString(value.ToString());
                    base.EditValueCore = val;
                }
                catch { 
                    base.EditValueCore = (decimal)0;
                }
            }
        }
        #endregion

        [Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public override string Text { get { return base.Text; } }

        /// <summary>
        /// Both members are static and shared by every instance. The separator is the first
        /// character of the current culture's decimal separator, read once when the type
        /// initializes.
        /// </summary>
        internal static DecimalConverter DConverter = new DecimalConverter();
        internal static  char CharSeparator = System.Globalization.NumberFormatInfo.CurrentInfo.NumberDecimalSeparator[0];
        internal CalcPopup Popup { get { return base.Popup as CalcPopup; } set { base.Popup = value; } }
        
        protected override void CreatePopup() {
            Popup = new CalcPopup(this);
        }
        [Browsable(true), Category("Appearance")]
        [TypeConverter(typeof(ExpandableObjectConverter))]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
        public new PersistentCalcEdit Properties { 
            get { return base.Properties as PersistentCalcEdit; } 
            set { base.Properties = value; } 
        }
        protected override void CreateProperties() {
            PropertiesCore = new PersistentCalcEdit();
        }

        protected override void EditorValueChanging(object sender, ChangingEventArgs e) {
            base.EditorValueChanging (sender, e);
            if(e.Cancel) return;
            string strVal = e.NewValue == null ? string.Empty : e.NewValue.ToString();
            // Text longer than Precision characters is refused outright, with signs and separators
            // counted. With Precision 5, "123456" is cancelled.
            if(strVal.Length > Properties.Precision) { e.Cancel = true; return; }
            ConvertDisplayTextToEditValue(strVal);
            string rightStrVal = CalcDecorator.GetRightStrDigit(strVal);
            // When CalcDecorator's form of the text differs from what was typed, the change
            // survives only if the DecimalConverter can still parse the raw text.
            if(strVal != rightStrVal) {
                e.Cancel = true;
                try {
                    DConverter.ConvertFromString(strVal);
                    e.Cancel = false;
                }
                catch {}
            }
        }
        
        protected override void PropertiesChanged(object sender, PropertiesChangedEventArgs e) {
            // This keeps the restore target for the next popup close in step with a direct
            // property change.
            if(e.IsExists("TextEditStyle"))
                editStyle = Properties.TextEditStyle;
            base.PropertiesChanged (sender, e);
        }

        protected override string GetSimpleDisplayText() {
            string text = EditValue == null || EditValue == System.DBNull.Value ? string.Empty : EditValue.ToString();
            // An open popup or a focused Standard editor shows plain EditValue.ToString(); every
            // other case uses the formatted GetDisplayText().
            if(Popup != null && Popup.IsVisible) return text;
            if(editStyle == TextEditStyles.Standard && ContainsFocus) return text; 
            return GetDisplayText();
        }

        protected override void SetupViewInfo() {
            base.SetupViewInfo();
            ((CalcEditViewInfo)(object)viewInfo).isPopupOpen = IsPopupOpen;
            // Layout runs first, then the popup-open flag and the chosen display text are pushed
            // into the view info.
            viewInfo.SetDisplayText(GetSimpleDisplayText());
        }
    }
}
