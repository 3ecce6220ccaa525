/*
 * Generic contract converting any item to a byte array and back.
 */
using System;

namespace WelnoVex.General.Serializers
{
    public interface IBinarySerializer
    {
        Byte[] SerializeBytes<T>(T item);
        T DeSerializeBytes<T>(Byte[] data);
    }
}
