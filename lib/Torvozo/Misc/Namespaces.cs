// Namespaces of the framework that part 008 imports without using any of their members; a namespace
// is only seen through a type, so each holds one empty marker.
namespace Torvozo.AddOnCGL { internal static class NamespaceMarker { } }
namespace Torvozo.Globalization { internal static class NamespaceMarker { } }
namespace Torvozo.Resources { internal static class NamespaceMarker { } }
namespace Torvozo.General { internal static class NamespaceMarker { } }
namespace Torvozo.UberPresenter { internal static class NamespaceMarker { } }
namespace Torvozo.Helpers.Crystal { internal static class NamespaceMarker { } }
namespace Torvozo.PresentationLayer.CustomText { internal static class NamespaceMarker { } }
namespace TorvoZo.Windows.Forms.CrystalReportControls { internal static class NamespaceMarker { } }
