// Stand-in for two outside libraries that the back end names only in using lines and never
// calls: ESC-POS-USB-NET (namespace ESC_POS_USB_NET.Printer, not served by NuGet) and
// LabelManager2 (the COM interop of a label-printing program). Their namespaces stay empty.
namespace ESC_POS_USB_NET.Printer { }
namespace LabelManager2 { }
