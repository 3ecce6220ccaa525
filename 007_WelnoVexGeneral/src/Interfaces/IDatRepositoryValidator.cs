/*
 * Checks a list of items and returns its findings as MessageArgs.
 */
using System.Collections.Generic;

using WelnoVex.General.Messaging;

namespace WelnoVex.General.Interfaces
{
    public interface IDatRepositoryValidator<T>
    {
        List<MessageArgs> Validate(List<T> repositoryList);
    }
}
