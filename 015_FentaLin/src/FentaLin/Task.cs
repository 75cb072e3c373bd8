/*
 * Empty class that has only a parameterless constructor and holds no data.
 */
namespace FentaLin
{
    public class Task
    {
        public Task()
        {
        }
    }
}
