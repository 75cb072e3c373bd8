/*
 * Names three task kinds, explicitly numbered 0 to 2.
 */
namespace FentaLin
{
    public enum MSProjectTaskTypes
    {
        task = 0,
        summary = 1,
        milestone = 2,
    }
}
