/*
 * Maps the destination currently set on GlobalDS.Instance to a new options form for it, and
 * returns null for any destination not listed.
 */
using System.Windows.Forms;
using PelsaTor.StuffItPlugIns.DataStructures;

namespace PelsaTor.StuffItPlugIns.ActionUILibrary
{
    internal class DestinationOptionsUI
    {
        /// <summary>
        /// Each read of this property constructs a new form rather than reusing an earlier one.
        /// </summary>
        static public Form OptionsUI
        {
            get
            {
                switch (GlobalDS.Instance.Destination)
                {
                    case DestinationID.AttachToEmail:
                        return new OptionsEmail();
                    case DestinationID.CreateFTPProfile:
                        return new OptionsFTP();
                    case DestinationID.BurnCDDVD:
                        return new OptionsCDDVDBurn();
                    default:
                        return null;
                }
            }
        }
    }
}
