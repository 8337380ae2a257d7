namespace CommonInfrastructure.Pattern.Generation
{
    public abstract class Factory<T>
    {
        public abstract T Create();
    }
}
