/*
 * Exposes four icon identifiers, 0 to 3, as static properties that each return a constant.
 */
namespace GallaTor.UI.Core;


#pragma warning disable CA1515 // Consider making public types internal
public class BasicIcons
#pragma warning restore CA1515 // Consider making public types internal
  {
  public static int NoIcon => 0;


  public static int Ok => 1;


  public static int Warning => 2;


  public static int RedCross => 3;
  }
