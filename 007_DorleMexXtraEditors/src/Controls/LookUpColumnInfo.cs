/*
 * Describes one column of a lookup popup list: the field it shows, its caption, width, display
 * format, alignment and whether it is shown. The setters normalize their input: Width never drops
 * below 5, and a null caption, field name or format string is stored as an empty string. Most
 * constructors chain to the parameterless one or to each other. The (name, w, caption) and (name,
 * w, caption, ft) constructors set every field themselves instead.
 */
#region Using directives

using System;
using System.Drawing;
#endregion

namespace DorleMex.XtraEditors.Controls {
	[System.ComponentModel.TypeConverter("DorleMex.XtraEditors.TypeConverters.LookUpColumnInfoTypeConverter, DorleMex.XtraEditors.Design")]
	public class LookUpColumnInfo {
		int width;
		/// <summary>
		/// Both fields are set by the editor when it copies columns. orderIndex is the column's
		/// position in the data source's property list, and stays -1 when no property of that name
		/// is found.
		/// </summary>
		internal int LeftSide;
		internal int orderIndex;
		string caption;
		string fieldName;
		string formatString;
		LookUpFormatType formatType;
		System.Drawing.StringAlignment alignment;
		bool visible;
		public LookUpColumnInfo() {
			this.FieldName = "";
			this.LeftSide = 0;
			orderIndex = -1;
			this.Width = 20;
			this.Caption = "";
			formatString = "";
			formatType = LookUpFormatType.None;
			alignment = StringAlignment.Near;
			visible = true;
		}
		public LookUpColumnInfo(string name) : this() {
			this.FieldName = name;
			this.Caption = name;
		}
		/// <summary>
		/// Only the width is set, so FieldName and Caption stay empty.
		/// </summary>
		public LookUpColumnInfo(int w) : this() {
			this.Width = w;
		}
		public LookUpColumnInfo(string name, int w) : this(name) {
			this.Width = w;
		}
		/// <summary>
		/// This overload does not chain to this(). The caption is taken as given rather than copied
		/// from the name, and a null caption becomes "".
		/// </summary>
		public LookUpColumnInfo(string name, int w, string caption) {
			this.LeftSide = 0;
			orderIndex = -1;
			visible = true;
			this.FieldName = name;
			this.Width = w;
			this.Caption = caption;
			alignment = StringAlignment.Near;
			this.FormatType = LookUpFormatType.None;
			this.FormatString = "";
		}
		public LookUpColumnInfo(string name, int w, string caption, bool vis) : this(name, w, caption) {
			this.Visible = vis;
		}
		public LookUpColumnInfo(string name, int w, string caption, LookUpFormatType ft) {
			this.LeftSide = 0;
			orderIndex = -1;
			this.Visible = true;
			this.FieldName = name;
			this.Width = w;
			this.Caption = caption;
			alignment = StringAlignment.Near;
			this.FormatType = ft;
			this.FormatString = "";
		}
		public LookUpColumnInfo(string name, int w, string caption, LookUpFormatType ft, string fs) : this(name, w, caption, ft) {
			this.FormatString = fs;
		}
		public LookUpColumnInfo(string name, int w, string caption, LookUpFormatType ft, string fs, bool vis) : this(name, w, caption, ft, fs) {
			this.Visible = vis;
		}
		/// <summary>
		/// The default width of 20 comes from the parameterless constructor.
		/// </summary>
		public int Width { 
			get {return width;}
			set {
				// Narrow widths are clamped. Setting 3 or -10 stores 5, while setting 40 stores
				// 40.
				width = Math.Max(5, value); 
			}
		}
		public string Caption {
			get {return caption;}
			set {
				if(value == null) value = "";
				caption = value;
			}
		}
		public string FieldName {
			get {return fieldName;}
			set {
				if(value == null) value = "";
				fieldName = value;
			}
		}
		public LookUpFormatType FormatType {
			get {return formatType;}
			set {
				if(this.FormatType != value) 
					formatType = value;
			}
		}
		public string FormatString {
			get {return formatString;}
			set {
				if(value == null) value = "";
				if(this.FormatString != value) 
				formatString = value;
			}
		}
		
		public StringAlignment Alignment {
			get { return alignment; }
			set {
				if(this.Alignment != value) alignment = value;
			}
		}
		public bool Visible {
			get { return visible; }
			set {
				if(this.Visible != value) visible = value;
			}
		}
	}
}
