/*
 * Record that round-trips through a string, also serializes to bytes, and exposes a Key.
 */
using System;

namespace WelnoVex.General.Interfaces
{
    public interface IDatRecord
    {
        String SerializeString();
        void DeSerializeString(String data);

        Byte[] SerializeBytes();

        String Key { get; }
    }
}
