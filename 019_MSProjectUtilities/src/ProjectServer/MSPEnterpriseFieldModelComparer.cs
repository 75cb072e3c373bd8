/*
 * Identifies field models by FieldName plus EntityType, ignoring Department and DataType. The hash
 * XORs those same two values, so equal models share a hash.
 */
using MSProjectUtilities.Fields;
using System.Collections.Generic;


namespace MSProjectUtilities.ProjectServer
{
    public class MSPEnterpriseFieldModelComparer : IEqualityComparer<MSPEnterpriseFieldModel>
    {
        public bool Equals(MSPEnterpriseFieldModel x, MSPEnterpriseFieldModel y)
        {
            return x.FieldName == y.FieldName && x.EntityType == y.EntityType;
        }

        public int GetHashCode(MSPEnterpriseFieldModel obj)
        {
            return obj.FieldName.GetHashCode() ^ obj.EntityType.GetHashCode();
        }
    }
}
