namespace DrateVan.Infrastructure.Repositories
{
    using System;
    using System.Linq;
    using System.Linq.Expressions;
    using Models;

    /// <summary>
    /// Contract for data access on one entity type T; it is IDisposable, so callers must dispose it
    /// to release the underlying context.
    /// </summary>
    public interface IGenericRepository<T> : IDisposable where T : class
    {
        #region public virtual IQueryable<T> GetAll()

        /// <summary>
        /// Generic Get method
        /// </summary>
        /// <returns>Returns all items from current table in database</returns>
        IQueryable<T> GetAll();

        #endregion

        #region public virtual IQueryable<T> FindBy(Expression<Func<T, bool>> predicate)

        /// <summary>
        /// Generic Get method that uses LINQ to get entities by filter
        /// </summary>
        /// <param name="predicate"></param>
        /// <returns></returns>
        IQueryable<T> FindBy(Expression<Func<T, bool>> predicate);

        #endregion

        #region public virtual IQueryable<T> FindBy(Expression<Func<T, bool>> predicate, params string[] navigationProperties)

        /// <summary>
        /// Generic Get method that uses LINQ to get entities by filter and/or with includes 
        /// </summary>
        /// <param name="predicate"></param>
        /// <param name="navigationProperties"></param>
        /// <returns></returns>
        IQueryable<T> FindBy(Expression<Func<T, bool>> predicate, params string[] navigationProperties);

        #endregion

        #region public virtual void Add(T entity)

        /// <summary>
        /// Generic Add method
        /// </summary>
        /// <param name="entity"></param>
        void Add(T entity);

        #endregion

        #region public virtual void Delete(T entity)

        /// <summary>
        /// Generic Delete method
        /// </summary>
        /// <param name="entity"></param>
        void Delete(T entity);

        #endregion

        #region public virtual void Edit(T entity)

        /// <summary>
        /// Generic Edit method
        /// </summary>
        /// <param name="entity"></param>
        void Edit(T entity);

        #endregion

        #region public virtual void Save()

        /// <summary>
        /// Generic save method
        /// </summary>
        bool Save();

        #endregion

        #region Refresh();

        /// <summary>
        /// Refresh has no documented contract here; implementations decide what state they reload.
        /// </summary>
        void Refresh();

        #endregion

        #region int RunRawQuery(string sql, params object[] parameters);

        /// <summary>
        /// Desired query execute for enter sql command
        /// </summary>
        /// <param name="sql">Enter sql command to execute</param>
        /// <param name="parameters">Parametters</param>
        /// <returns>Returns an int that is the result of execution</returns>
        int RunRawQuery(string sql, params object[] parameters);

        #endregion

        #region IEnumerable<K> RunQuery<K>(string sql, params object[] parameters);

        /// <summary>
        /// Query execution method which allows custom datatype return
        /// </summary>
        /// <typeparam name="K">Return type</typeparam>
        /// <param name="sql">Query text</param>
        /// <param name="parameters">Parametters</param>
        /// <returns>Returns results from sql execution in custom datatypes</returns>
        System.Collections.Generic.IEnumerable<K> RunQuery<K>(string sql, params object[] parameters);

        #endregion
    }
}
