// Namespaces the bar files import that hold no type; an empty namespace of the editors assembly is not
// in its metadata, so they are declared here too, so that those using directives resolve.
namespace DorleMex.Skins { }
namespace DorleMex.Utils.Menu { }
namespace DorleMex.Utils.Drawing.Helpers { }
namespace DorleMex.XtraEditors.Drawing { }
namespace DorleMex.XtraEditors.Customization { }
