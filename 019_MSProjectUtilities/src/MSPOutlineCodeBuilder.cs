/*
 * An empty internal class with only a parameterless constructor and no members.
 */
namespace MSProjectUtilities
{
    class MSPOutlineCodeBuilder
    {
        public MSPOutlineCodeBuilder()
        {
            
        }
    }
}
