// The files import both Agora.Engine and Agora.Gateway, which each hold a csAgora and a csLibrary;
// this library talks to the engine through the gateway's client classes.
global using csAgora = Agora.Gateway.csAgora;
global using csLibrary = Agora.Gateway.csLibrary;
// ProfileWrapper derives from it without an import; the UserWrapper copy is the fuller one.
global using GlobalisedWrapper = Agora.Setup.UserWrapper.GlobalisedWrapper;

// Namespaces that the files import but that hold no types of their own.
namespace Agora.Utilities { }
namespace Agora.Setup.GlobalisedProperty1 { }
namespace Agora.Gateway.Standard { }
