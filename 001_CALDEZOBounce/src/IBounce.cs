/*
 * Bundles a database connection check with the product, update and system interfaces.
 */
namespace CALDEZO.Bounce
{
    public interface IBounce
    {
        bool DbConnectionOK();
        ProductInterface productInterface { get; }
        UpdateInterface updateInterface { get; }
        SystemInterface systemInterface { get; }
    }
}
