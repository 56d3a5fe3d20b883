using System;
using System.ComponentModel;

namespace DorleMex.XtraEditors.Controls {
	/// <summary>
	/// The input mask of a text editor: the mask itself, its kind (simple letters such as 0, 9, L
	/// or a regular expression), the character shown in empty places, whether literals are kept in
	/// the value, whether an incomplete value passes validation and whether a refused key beeps.
	/// Each change raises AfterChange with the name of the property.
	/// </summary>
	[TypeConverter(typeof(ExpandableObjectConverter))]
	public class MaskData : ICloneable {
		MaskType maskType = MaskType.None;
		string editMask = "";
		string blank = "_";
		bool saveLiteral = true;
		bool ignoreMaskBlank = true;
		bool beepOnError = false;
		public event ChangeEventHandler AfterChange;
		public MaskData() { }
		void OnChanged(string name, object value) {
			if(AfterChange != null) AfterChange(this, new ChangeEventArgs(name, value));
		}
		[DefaultValue(MaskType.None)]
		public MaskType MaskType {
			get { return maskType; }
			set { if(maskType == value) return; maskType = value; OnChanged("MaskType", value); }
		}
		[DefaultValue("")]
		public string EditMask {
			get { return editMask; }
			set {
				if(value == null) value = "";
				if(editMask == value) return;
				editMask = value; OnChanged("EditMask", value);
			}
		}
		/// <summary>
		/// One character; an empty value keeps the one before.
		/// </summary>
		[DefaultValue("_")]
		public string Blank {
			get { return blank; }
			set {
				if(string.IsNullOrEmpty(value)) return;
				value = value.Substring(0, 1);
				if(blank == value) return;
				blank = value; OnChanged("Blank", value);
			}
		}
		[DefaultValue(true)]
		public bool SaveLiteral {
			get { return saveLiteral; }
			set { if(saveLiteral == value) return; saveLiteral = value; OnChanged("SaveLiteral", value); }
		}
		[DefaultValue(true)]
		public bool IgnoreMaskBlank {
			get { return ignoreMaskBlank; }
			set { if(ignoreMaskBlank == value) return; ignoreMaskBlank = value; OnChanged("IgnoreMaskBlank", value); }
		}
		[DefaultValue(false)]
		public bool BeepOnError {
			get { return beepOnError; }
			set { if(beepOnError == value) return; beepOnError = value; OnChanged("BeepOnError", value); }
		}
		public void Assign(MaskData source) {
			if(source == null) return;
			MaskType = source.MaskType;
			EditMask = source.EditMask;
			Blank = source.Blank;
			SaveLiteral = source.SaveLiteral;
			IgnoreMaskBlank = source.IgnoreMaskBlank;
			BeepOnError = source.BeepOnError;
		}
		public bool Compare(MaskData data) {
			return data != null && data.maskType == maskType && data.editMask == editMask && data.blank == blank &&
				data.saveLiteral == saveLiteral && data.ignoreMaskBlank == ignoreMaskBlank && data.beepOnError == beepOnError;
		}
		object ICloneable.Clone() {
			MaskData res = new MaskData();
			res.Assign(this);
			return res;
		}
		public override string ToString() { return editMask; }
	}
}
