using System;
using System.Collections;
using System.ComponentModel;

namespace DorleMex.XtraBars {
	/// <summary>
	/// How the designer describes one link: the item, a separator before it and the link's own
	/// caption, image and width. The link itself is made when the manager ends its initialization.
	/// </summary>
	public class LinkPersistInfo {
		BarItem item;
		bool beginGroup, userDefine, mostRecentlyUsed;
		string userCaption;
		int userImageIndex, width;
		public LinkPersistInfo() : this(null, false) { }
		public LinkPersistInfo(BarItem item) : this(item, false) { }
		public LinkPersistInfo(BarItem item, bool beginGroup) : this(item, beginGroup, "", -1, 0, false, true) { }
		/// <summary>
		/// Width is the width of the link's editor; 0 keeps the item's own.
		/// </summary>
		public LinkPersistInfo(int width, BarItem item) : this(item, false, "", -1, width, false, true) { }
		/// <summary>
		/// The caption and image are applied to the link only when userDefine is set.
		/// </summary>
		public LinkPersistInfo(BarItem item, bool beginGroup, string userCaption, int userImageIndex, int width, bool userDefine, bool mostRecentlyUsed) {
			this.item = item;
			this.beginGroup = beginGroup;
			this.userCaption = userCaption;
			this.userImageIndex = userImageIndex;
			this.width = width;
			this.userDefine = userDefine;
			this.mostRecentlyUsed = mostRecentlyUsed;
		}
		public BarItem Item { get { return item; } set { item = value; } }
		public bool BeginGroup { get { return beginGroup; } set { beginGroup = value; } }
		public string UserCaption { get { return userCaption; } set { userCaption = value; } }
		public int UserImageIndex { get { return userImageIndex; } set { userImageIndex = value; } }
		public int Width { get { return width; } set { width = value; } }
		public bool UserDefine { get { return userDefine; } set { userDefine = value; } }
		public bool MostRecentlyUsed { get { return mostRecentlyUsed; } set { mostRecentlyUsed = value; } }
		/// <summary>
		/// Adds the link to the holder and gives it the stored values.
		/// </summary>
		internal BarItemLink CreateLink(BarItemLinks holder) {
			if(Item == null) return null;
			BarItemLink link = holder.Add(Item);
			link.BeginGroup = BeginGroup;
			link.Width = Width;
			link.MostRecentlyUsed = MostRecentlyUsed;
			if(UserDefine) {
				if(UserCaption != null && UserCaption.Length > 0) link.Caption = UserCaption;
				if(UserImageIndex >= 0) link.ImageIndex = UserImageIndex;
			}
			return link;
		}
	}

	/// <summary>
	/// The list of LinkPersistInfo the designer passes to a bar, a sub-menu or a popup menu.
	/// </summary>
	public class LinksInfo : CollectionBase {
		public LinksInfo() { }
		public LinksInfo(object[] links) {
			if(links == null) return;
			foreach(object link in links) {
				LinkPersistInfo info = link as LinkPersistInfo;
				if(info == null && link is BarItem) info = new LinkPersistInfo((BarItem)link);
				if(info != null) List.Add(info);
			}
		}
		public LinkPersistInfo this[int index] { get { return (LinkPersistInfo)List[index]; } }
		public int Add(LinkPersistInfo info) { return List.Add(info); }
		/// <summary>
		/// Replaces the links of the holder with those described here.
		/// </summary>
		internal void CreateLinks(BarItemLinks holder) {
			holder.Clear();
			foreach(LinkPersistInfo info in this) info.CreateLink(holder);
		}
	}
}
