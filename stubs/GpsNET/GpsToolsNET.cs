// Stand-in for the GpsToolsNET library (not available): only the types that GpsViewNET names.
// GpsViewNET uses them in its mouse-event signatures and calls none of their members.
namespace GpsToolsNET
{
   /// <summary>A position on the map.</summary>
   public class Position
   {
   }

   /// <summary>An object drawn on the map.</summary>
   public interface IDrawObject
   {
   }
}
