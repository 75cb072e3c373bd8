/*
 * Holds a snapshot of a published Project Server project's name, check-out state, checking-out
 * user and last save time. Its properties can be set only from within the class, through the
 * static factory.
 */
using Microsoft.ProjectServer.Client;
using System;

namespace MSProjectUtilities.ProjectServer
{
    public class PWAProjectDetails
    {
        public string Name { get; private set; }

        public bool IsCheckedOut { get; private set; }

        public string CheckedOutBy { get; private set; }

        public DateTime LastModified { get; private set; }

        public static PWAProjectDetails FromPublishedPrject(PublishedProject pubPrj)
        {
            var ret = new PWAProjectDetails()
            {
                Name = pubPrj.Name,
                IsCheckedOut = pubPrj.IsCheckedOut,
                LastModified = pubPrj.LastSavedDate,
            };

            var checkedOutBy = string.Empty;
            // Any exception from reading the checking-out user's title is swallowed, so
            // CheckedOutBy becomes an empty string and the factory still returns a result.
            try
            {
                checkedOutBy = pubPrj.CheckedOutBy.Title;
            }
            catch (Exception)
            {

                checkedOutBy = string.Empty;
            }
            ret.CheckedOutBy = checkedOutBy;
            return ret;
        }
    }

}
