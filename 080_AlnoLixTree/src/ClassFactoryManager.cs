/*
 * Part of the class factory manager, which creates tree objects through an exchangeable project
 * factory. SetClassFactoryProject swaps in a caller's factory or restores the default one. Each
 * Create method delegates construction to m_FactoryProject, then counts the new object in
 * m_ObjectCountProject and wires it to a root. Data objects and collections also get an
 * identification and are registered in the root cache, while history entries and history
 * collections only receive their root.
 */
using System;

namespace AlnoLix.Tree
{
    public sealed partial class ClassFactoryManager
    {
        private bool m_FactoryProjectSet;

        /// <summary>Whether a caller has installed its own project class factory.</summary>
        public bool IsClassFactoryProjectSet()
        {
            return m_FactoryProjectSet;
        }

        /// <summary>
        /// Installs a project class factory (a class derived from ClassFactoryProject), so that the
        /// tree creates the caller's derived classes from now on.
        /// </summary>
        public void SetClassFactoryProject(ClassFactoryProject factory)
        {
            // Null restores a plain ClassFactoryProject and clears the flag, so
            // IsClassFactoryProjectSet reports false again.
            m_FactoryProject = factory ?? new ClassFactoryProject();
            m_FactoryProjectSet = factory != null;
        }

        internal VisualFrameworkUserSettings CreateVisualFrameworkUserSettings(DataObjectBase Parent, bool ReadOnly)
        {
            VisualFrameworkUserSettings obj = m_FactoryProject.CreateVisualFrameworkUserSettings(Parent, ReadOnly);
            if (obj != null)
            {
                m_ObjectCountProject++;
                obj.Root(m_Root);
                // Collections get a fresh random Guid so that the cache can hold them like any
                // other object.
                obj.Identification(Guid.NewGuid());
                m_Root.Cache.AddObject(obj);
            }
            return obj;
        }
        internal VisualFrameworkUserSettingHistory CreateVisualFrameworkUserSettingHistory(Root root, DataObjectBase Parent)
        {
            VisualFrameworkUserSettingHistory obj = m_FactoryProject.CreateVisualFrameworkUserSettingHistory(Parent);
            if (obj != null)
            {
                // Histories get the root passed in, not m_Root, and are not added to the cache.
                obj.SetRoot(root);
                m_ObjectCountProject++;
            }
            return obj;
        }
        internal VisualFrameworkUserSettingHistories CreateVisualFrameworkUserSettingHistories(Root root, DataObjectBase Parent)
        {
            VisualFrameworkUserSettingHistories coll = m_FactoryProject.CreateVisualFrameworkUserSettingHistories();
            if (coll != null)
            {
                // Init hands the collection its root and parent before the collection is counted.
                coll.Init(root, Parent);
                m_ObjectCountProject++;
            }
            return coll;
        }
        internal XMLType CreateXMLType(System.Guid ID, DataCollectionBase Parent, bool ReadOnly)
        {
            // An object already cached under ID is returned unchanged and is not counted again. If
            // an object of another type is cached under that ID, the cast throws.
            XMLType obj = (XMLType)m_Root.Cache.GetObject(ID);
            if (obj == null)
            {
                obj = m_FactoryProject.CreateXMLType(Parent, ReadOnly);
                if (obj != null)
                {
                    m_ObjectCountProject++;
                    obj.Root(m_Root);
                    // New objects take the requested ID rather than a generated one.
                    obj.Identification(ID);
                    m_Root.Cache.AddObject(obj);
                }
            }
            return obj;
        }
        internal XMLTypes CreateXMLTypes(DataObjectBase Parent, bool ReadOnly)
        {
            XMLTypes obj = m_FactoryProject.CreateXMLTypes(Parent, ReadOnly);
            if (obj != null)
            {
                m_ObjectCountProject++;
                obj.Root(m_Root);
                obj.Identification(Guid.NewGuid());
                m_Root.Cache.AddObject(obj);
            }
            return obj;
        }
        internal XMLTypeHistory CreateXMLTypeHistory(Root root, DataObjectBase Parent)
        {
            XMLTypeHistory obj = m_FactoryProject.CreateXMLTypeHistory(Parent);
            if (obj != null)
            {
                obj.SetRoot(root);
                m_ObjectCountProject++;
            }
            return obj;
        }
        internal XMLTypeHistories CreateXMLTypeHistories(Root root, DataObjectBase Parent)
        {
            XMLTypeHistories coll = m_FactoryProject.CreateXMLTypeHistories();
            if (coll != null)
            {
                coll.Init(root, Parent);
                m_ObjectCountProject++;
            }
            return coll;
        }
    }
}
