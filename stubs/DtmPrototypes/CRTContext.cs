// Stand-in for the DTM vendor framework: the runtime context a frame attaches to a DTM.
namespace IKS.DTM.FDT.Runtime
{
    public class CRTContext
    {
    }
}
