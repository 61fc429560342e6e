/*
 * Holds a drive's vendor, product and revision strings and its drive letter. GetDriveRegionInfo
 * builds a fresh instance for the given letter on each call.
 */
namespace CdDvdRegionInfo
{
  /// <summary>
  /// CD DVD Drive Region Info Class
  /// </summary>
  public partial class CdDvdRegionClass 
  {
    #region Exposed fields

    public string VendorId;
    public string ProductId;
    public string RevLevel;
    public sbyte DriveLetter;

    #endregion

    #region Public methods

    public static CdDvdRegionClass GetDriveRegionInfo(sbyte driveLetter)
    { 
      return new CdDvdRegionClass(driveLetter);
    }
    #endregion
  }
}
