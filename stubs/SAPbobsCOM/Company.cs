// Stand-in for the client's data API (SAPbobsCOM). The library only hands the session's company
// on as a type, so the stand-in company carries no data.
namespace SAPbobsCOM
{
    public interface Company { }

    public class CompanyClass : Company { }
}
