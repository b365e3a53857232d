using System;

namespace WeldeNia
{
    /// <summary>The right (bit number of BC_USERS.FLAGS) that editing a tree-node type needs.</summary>
    public class TypeRightRel
    {
        public readonly Type ObjectType;
        public readonly int RightNumber;

        public TypeRightRel(Type objectType, int rightNumber)
        {
            ObjectType = objectType;
            RightNumber = rightNumber;
        }
    }
}
