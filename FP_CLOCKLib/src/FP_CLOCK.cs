namespace FP_CLOCKLib
{
    using System.Runtime.InteropServices;

    /// <summary>
    /// The coclass interface: `new FP_CLOCK()` creates an FP_CLOCKClass, as an interop assembly
    /// declares it over the default interface and the event interface.
    /// </summary>
    [ComImport, Guid("746FB421-B7D9-4EB8-9737-EEC7FFB74136"), CoClass(typeof(FP_CLOCKClass))]
    public interface FP_CLOCK : _DFP_CLOCK, _DFP_CLOCKEvents_Event
    {
    }

    /// <summary>The event interface of the control; it raises no events that the program handles.</summary>
    [ComVisible(false), TypeLibType(TypeLibTypeFlags.FHidden)]
    public interface _DFP_CLOCKEvents_Event
    {
    }
}
