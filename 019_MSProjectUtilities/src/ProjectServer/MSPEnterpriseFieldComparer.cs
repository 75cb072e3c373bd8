/*
 * Treats two enterprise fields as equal when Name and EntityType match, so the same name on Task
 * and Resource counts as two distinct fields.
 */
using MSProjectUtilities.Fields;
using System.Collections.Generic;


namespace MSProjectUtilities.ProjectServer
{
    public class MSPEnterpriseFieldComparer : IEqualityComparer<IMSPEnterpriseField>
    {
        public bool Equals(IMSPEnterpriseField x, IMSPEnterpriseField y)
        {
            return x.Name == y.Name && x.EntityType == y.EntityType;
        }

        public int GetHashCode(IMSPEnterpriseField obj)
        {
            // XORs the same two parts Equals compares, so equal fields hash alike.
            return obj.Name.GetHashCode() ^ obj.EntityType.GetHashCode();
        }
    }
}
